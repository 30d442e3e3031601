''' <summary>
''' Holds one argument's name, type, parameter name, original text and two flags; the constructors
''' differ only in which fields they set.
''' </summary>
Friend Structure ArgumentsSet
    Public sArgumentName As String
    Public sArgumentType As String
    Public sParameterName As String
    Public sOriArgument As String
    Public bIsBar As Boolean
    Public bIsArray As Boolean

    ''' <summary>
    ''' Sets the type to "Single" and leaves sParameterName and sOriArgument as Nothing rather than
    ''' empty, with both flags False.
    ''' </summary>
    Public Sub New(sName As String)
        sArgumentName = sName
        sArgumentType = "Single"
    End Sub

    ''' <summary>
    ''' bIsArray stays False; only the four-argument form sets it.
    ''' </summary>
    Public Sub New(sName As String, sType As String, bBar As Boolean)
        sArgumentName = sName
        sArgumentType = sType
        bIsBar = bBar
        sParameterName = ""
        sOriArgument = ""
    End Sub

    Public Sub New(sName As String, sType As String, bBar As Boolean, bArray As Boolean)
        sArgumentName = sName
        sArgumentType = sType
        bIsBar = bBar
        bIsArray = bArray
        sParameterName = ""
        sOriArgument = ""
    End Sub
End Structure
