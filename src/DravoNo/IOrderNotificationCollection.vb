' Declares the COM-visible contract for a set of order notifications, each identified by account,
' symbol, country, exchange, symbol type and date. RemoveNotification, ContainsNotification and
' the default Notification property all take that same six-part key. AddNotification takes a whole
' IOrderNotification, and NotificationsByAccount and Notifications return arrays.
Imports System.Guid, _
    System.Runtime.InteropServices

<Guid("018DAFC3-97E8-4EFE-9206-5CC29D33090D")> _
Public Interface IOrderNotificationCollection

    Sub ClearNotifications()
    Sub RemoveNotification(ByVal sAccountName As String, ByVal sSymbol As String, _
            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date)
    Function ContainsNotification(ByVal sAccountName As String, ByVal sSymbol As String, _
            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date) As Boolean
    Sub AddNotification(ByVal oNotification As IOrderNotification)
    Function NotificationsByAccount(ByVal sAccountName As String) As IOrderNotification()

    ''' <summary>
    ''' Because this is the Default property, a caller can write oCollection(sAccount, sSymbol,
    ''' sCountry, sExchange, nType, dDate) to read or assign an entry.
    ''' </summary>
    Default Property Notification(ByVal sAccountName As String, ByVal sSymbol As String, _
            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date) As IOrderNotification

    ReadOnly Property Notifications() As IOrderNotification()
    ReadOnly Property NumNotifications() As Integer
End Interface
