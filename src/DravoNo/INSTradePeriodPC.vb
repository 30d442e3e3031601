Imports System.Runtime.InteropServices

''' <summary>
''' The trading sessions of an exchange for one periodicity and compression: whether a time is in a
''' session, which trading day a time belongs to, and when that day's session closes.
''' </summary>
<Guid(INSTradePeriodPCGUID)> _
Public Interface INSTradePeriodPC

    ReadOnly Property Exchange() As String
    Function InSession(ByVal dDate As Date) As Boolean
    Function IsValidDate(ByVal dDate As Date) As Boolean
    Function MakeTradeDate(ByVal dDate As Date) As Date
    Function MakeCloseDate(ByVal dDate As Date) As Date
    Function ConvertDateToTBO(ByVal dDate As Date) As Integer

End Interface
