' Describes what a broker connection supports: the accounts it serves, with their margin, equity,
' buying power, starting balance and allocation figures; the symbols that are easy to borrow; and,
' for each symbol type and order type, the allowed actions, routes, times in force and time
' triggers. Support is registered with the Add methods, withdrawn with the Remove methods and
' queried with the Is and Get methods, which use the same account-name or symbol-type/order-type
' keys. Broker-wide settings such as the default route, paper trading, all-or-none and maximum
' leverage are plain properties.
Imports System.Runtime.InteropServices
Imports System.Collections.Generic

<Guid("F71C86D7-6A6C-4A91-9FA9-0BCDFEA1A925")> _
Public Interface IOrderSupport

    Sub AddAccountSupport(ByVal sAccountName As String, ByVal dMargin As Double, ByVal dCurrentEquity As Double, _
        ByVal dCurrentBuyingPower As Double, ByVal dStartingBalance As Double, ByVal dAllocated As Double)
    ''' <summary>
    ''' Symbols are registered in bulk for one symbol type, and IsEasyToBorrow checks a single
    ''' symbol against a symbol type.
    ''' </summary>
    Sub AddToEasyToBorrowList(ByVal listSymbols As List(Of String), ByVal nSymbolType As enuSymbolType)
    Sub RemoveAccountSupport(ByVal sAccountName As String)
    Function GetAccountName(ByVal nIndex As Integer) As String
    ''' <summary>
    ''' Because the array is ByRef, an implementation can size and hand back a new array instead of
    ''' filling one the caller made.
    ''' </summary>
    Function GetAccountNames(ByRef asAccountNames() As String) As Integer
    Sub GetAccountSupport(ByVal sAccountName As String, ByRef dMargin As Double, ByRef dCurrentEquity As Double, _
        ByRef dCurrentBuyingPower As Double, ByRef dStartingBalance As Double, ByRef dAllocated As Double)
    ''' <summary>
    ''' Index-based twin of GetAccountSupport, for walking accounts by position instead of by name
    ''' alongside GetAccountName and NumSupportedAccounts.
    ''' </summary>
    Sub GetAccountSupportByIndex(ByVal nIndex As Integer, ByRef dMargin As Double, ByRef dCurrentEquity As Double, _
        ByRef dCurrentBuyingPower As Double, ByRef dStartingBalance As Double, ByRef dAllocated As Double)
    Function IsAccountSupported(ByVal sAccountName As String) As Boolean
    Function IsEasyToBorrow(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As Boolean
    ''' <summary>
    ''' Registers, for one symbol type and order type, the allowed actions, routes and times in
    ''' force, and whether time triggers are allowed. GetOrderTypeSupport hands back the same four
    ''' items through ByRef parameters.
    ''' </summary>
    Sub AddOrderTypeSupport(ByVal nSymbolType As enuSymbolType, ByVal nOrderType As IOrder.enuOrderType, _
        ByVal anOrderActions() As IOrder.enuOrderAction, ByVal asOrderRoutes() As String, ByVal anOrderTIFs() As IOrder.enuTimeInForce, _
        ByVal bAllowTimeTrigger As Boolean)
    Sub RemoveOrderTypeSupport(ByVal nSymbolType As enuSymbolType, ByVal nOrderType As IOrder.enuOrderType)
    Function IsOrderTypeSupported(ByVal nSymbolType As enuSymbolType, ByVal nOrderType As IOrder.enuOrderType) As Boolean
    Function IsOrderActionSupported(ByVal nSymbolType As enuSymbolType, _
        ByVal nOrderType As IOrder.enuOrderType, ByVal nOrderAction As IOrder.enuOrderAction) As Boolean
    Function IsOrderRouteSupported(ByVal nSymbolType As enuSymbolType, _
        ByVal nOrderType As IOrder.enuOrderType, ByVal sOrderRoute As String) As Boolean
    Function IsOrderTIFSupported(ByVal nSymbolType As enuSymbolType, _
        ByVal nOrderType As IOrder.enuOrderType, ByVal nOrderTIF As IOrder.enuTimeInForce) As Boolean
    Function IsTimeTriggerSupported(ByVal nSymbolType As enuSymbolType, ByVal nOrderType As IOrder.enuOrderType) As Boolean
    Function IsOptionTypeCondition(ByVal nSymbolType As enuSymbolType, ByVal oCondition As ITradeCondition) As Boolean
    Function GetOrderType(ByVal nSymbolType As enuSymbolType, ByVal nIndex As Integer) As IOrder.enuOrderType
    Function GetOrderTypes(ByVal nSymbolType As enuSymbolType, ByRef anOrderTypes() As IOrder.enuOrderType) As Integer
    Sub GetOrderTypeSupport(ByVal nSymbolType As enuSymbolType, ByVal nOrderType As IOrder.enuOrderType, _
        ByRef anOrderActions() As IOrder.enuOrderAction, ByRef asOrderRoutes() As String, _
        ByRef anOrderTIFs() As IOrder.enuTimeInForce, ByRef bAllowTimeTrigger As Boolean)
    Sub GetOrderTypeSupportByIndex(ByVal nSymbolType As enuSymbolType, _
        ByVal nIndex As Integer, ByRef anOrderActions() As IOrder.enuOrderAction, ByRef asOrderRoutes() As String, _
        ByRef anOrderTIFs() As IOrder.enuTimeInForce, ByRef bAllowTimeTrigger As Boolean)
    Function SymbolTypeSupported(ByVal nSymbolType As enuSymbolType) As Boolean

    ReadOnly Property NumSupportedAccounts() As Integer
    ''' <summary>
    ''' As the default property, this count can be read with oSupport(nSymbolType).
    ''' </summary>
    Default ReadOnly Property NumSupportedOrderTypes(ByVal nSymbolType As enuSymbolType) As Integer

    Property Broker() As String
    Property DefaultRoute() As String
    Property PaperBased() As Boolean
    Property AllorNone() As Boolean
    Property MaxLeverage() As Single
End Interface
