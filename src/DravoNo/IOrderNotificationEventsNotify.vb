' Callback contract for a listener that is told about order notification changes. Each callback
' passes the affected IOrder, and Name gives the listener a readable identity.
Imports System.Guid, _
    System.Runtime.InteropServices

<Guid("5998638E-4C3A-41C8-8109-73A41E493A4A")> _
Public Interface IOrderNotificationEventsNotify

    Sub OrderNotificationSubmitted(ByVal oOrder As IOrder)
    Sub OrderNotificationAcknowledged(ByVal oOrder As IOrder)
    Sub OrderNotificationRemoved(ByVal oOrder As IOrder)
    Sub OrderNotificationHistoryAdded(ByVal oOrder As IOrder)
    Sub OrderNotificationHistoryDeleted(ByVal oOrder As IOrder)

    ReadOnly Property Name() As String
End Interface
