''' <summary>
''' Declares delegate types for calls handed across threads: Subs taking nothing, one string,
''' single, integer or boolean, or a periodicity and compression pair, plus parameterless functions
''' returning a boolean, string or single.
''' </summary>
Public Module modDelegates
    Public Delegate Sub DelegateThreadSynchSub()

    Public Delegate Sub DelegateThreadSynchSubString(ByVal sValue As String)

    Public Delegate Sub DelegateThreadSynchSubSingle(ByVal fValue As Single)

    Public Delegate Sub DelegateThreadSynchSubInteger(ByVal nValue As Integer)

    Public Delegate Sub DelegateThreadSynchSubBoolean(ByVal bValue As Boolean)
    Public Delegate Sub DelegateThreadSynchSubPC(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    Public Delegate Function DelegateGetBoolean() As Boolean
    Public Delegate Function DelegateGetString() As String
    Public Delegate Function DelegateGetSingle() As Single
End Module
