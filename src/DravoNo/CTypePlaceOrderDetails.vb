''' <summary>The details of an order to place or replace at a broker.</summary>
Public Class CTypePlaceOrderDetails
    Public sAccountName As String
    Public sSymbol As String
    Public sCountry As String
    Public sExchange As String
    Public nSymbolType As enuSymbolType
    Public nOrderClass As IOrder.enuOrderClass
    Public oOptionContract As IOption
    Public nOrderAction As IOrder.enuOrderAction
    Public nOrderType As IOrder.enuOrderType
    Public nOrderTIF As IOrder.enuTimeInForce
    Public sOrderRoute As String
    Public fQuantity As Single
    Public dLimitPrice As Double
    Public dStopPrice As Double
End Class
