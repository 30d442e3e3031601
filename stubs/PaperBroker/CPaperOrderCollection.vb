' Stand-in for a broker's order list (DravoNo.IOrderCollection) in the paper broker (see CPaperBrokerClient).

''' <summary>The paper broker's orders (working or done), by order number, in the order they came.</summary>
Public Class CPaperOrderCollection
    Implements IOrderCollection

    Private ReadOnly mcolOrders As New List(Of IOrder)

    Private Shared Function Same(ByVal sA As String, ByVal sB As String) As Boolean
        Return String.Equals(If(sA, String.Empty), If(sB, String.Empty), StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function OfSymbol(ByVal oOrder As IOrder, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String) As Boolean
        Return Same(oOrder.AccountName, sAccountName) AndAlso Same(oOrder.Symbol, sSymbol) AndAlso Same(oOrder.Country, sCountry)
    End Function

    Private Shared Function OfUnderlyer(ByVal oOrder As IOrder, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
        Return Same(oOrder.AccountName, sAccountName) AndAlso Same(oOrder.UnderlyerSymbol, sSymbol) AndAlso Same(oOrder.UnderlyerCountry, sCountry) _
            AndAlso Same(oOrder.UnderlyerExchange, sExchange) AndAlso oOrder.UnderlyerSymbolType = nSymbolType
    End Function

    Public Sub ClearOrders() Implements IOrderCollection.ClearOrders
        SyncLock mcolOrders
            mcolOrders.Clear()
        End SyncLock
    End Sub

    Public Sub RemoveOrder(ByVal sOrderNumber As String) Implements IOrderCollection.RemoveOrder
        SyncLock mcolOrders
            mcolOrders.RemoveAll(Function(o) o.OrderNumber = sOrderNumber)
        End SyncLock
    End Sub

    Public Function ContainsOrder(ByVal sOrderNumber As String) As Boolean Implements IOrderCollection.ContainsOrder
        Return Orders.Exists(Function(o) o.OrderNumber = sOrderNumber)
    End Function

    Public Function ContainsOrders(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IOrderCollection.ContainsOrders
        Return OrdersBySymbol(sAccountName, sSymbol, sCountry, sExchange, nSymbolType).Count > 0
    End Function

    Public Function ContainsOrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IOrderCollection.ContainsOrdersByUnderlyer
        Return OrdersByUnderlyer(sAccountName, sSymbol, sCountry, sExchange, nSymbolType).Count > 0
    End Function

    Public Sub AddOrder(ByVal sOrderNumber As String, ByVal oOrder As IOrder) Implements IOrderCollection.AddOrder
        SyncLock mcolOrders
            mcolOrders.RemoveAll(Function(o) o.OrderNumber = sOrderNumber)
            mcolOrders.Add(oOrder)
        End SyncLock
    End Sub

    Public Function OrdersByAccount(ByVal sAccountName As String) As List(Of IOrder) Implements IOrderCollection.OrdersByAccount
        Return Orders.FindAll(Function(o) Same(o.AccountName, sAccountName))
    End Function

    Public Function OrderByToken(ByVal sOrderToken As String) As IOrder Implements IOrderCollection.OrderByToken
        If String.IsNullOrEmpty(sOrderToken) Then Return Nothing
        Return Orders.Find(Function(o) o.Token = sOrderToken)
    End Function

    Public Function OrdersBySymbol(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As List(Of IOrder) Implements IOrderCollection.OrdersBySymbol
        Return Orders.FindAll(Function(o) OfSymbol(o, sAccountName, sSymbol, sCountry) AndAlso Same(o.Exchange, sExchange) AndAlso o.SymbolType = nSymbolType)
    End Function

    Public Function OrdersBySymbol(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String) As List(Of IOrder) Implements IOrderCollection.OrdersBySymbol
        Return Orders.FindAll(Function(o) OfSymbol(o, sAccountName, sSymbol, sCountry))
    End Function

    Public Function OrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As List(Of IOrder) Implements IOrderCollection.OrdersByUnderlyer
        Return Orders.FindAll(Function(o) OfUnderlyer(o, sAccountName, sSymbol, sCountry, sExchange, nSymbolType))
    End Function

    Public Function ExecutedOrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dStartDate As Date) As List(Of IOrder) Implements IOrderCollection.ExecutedOrdersByUnderlyer
        Return Orders.FindAll(Function(o) OfUnderlyer(o, sAccountName, sSymbol, sCountry, sExchange, nSymbolType) AndAlso _
                                          o.OrderEvent = IOrder.enuOrderEvent.enuOrderExecuted AndAlso o.ExecutionDate >= dStartDate)
    End Function

    Public Function OrdersVB6(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef aoOrders() As IOrder) As Integer Implements IOrderCollection.OrdersVB6
        aoOrders = OrdersBySymbol(sAccountName, sSymbol, sCountry, sExchange, nSymbolType).ToArray()
        Return aoOrders.Length
    End Function

    Public Function GetSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer Implements IOrderCollection.GetSymbols
        Dim colKeys As New List(Of IOrder)
        For Each oOrder As IOrder In OrdersByAccount(sAccountName)
            If Not colKeys.Exists(Function(o) Same(o.Symbol, oOrder.Symbol) AndAlso Same(o.Country, oOrder.Country) AndAlso Same(o.Exchange, oOrder.Exchange) AndAlso o.SymbolType = oOrder.SymbolType) Then colKeys.Add(oOrder)
        Next
        asSymbols = colKeys.ConvertAll(Function(o) o.Symbol).ToArray()
        asCountries = colKeys.ConvertAll(Function(o) o.Country).ToArray()
        asExchanges = colKeys.ConvertAll(Function(o) o.Exchange).ToArray()
        anSymbolTypes = colKeys.ConvertAll(Function(o) o.SymbolType).ToArray()
        Return colKeys.Count
    End Function

    Default Public Property Order(ByVal sOrderNumber As String) As IOrder Implements IOrderCollection.Order
        Get
            Return Orders.Find(Function(o) o.OrderNumber = sOrderNumber)
        End Get
        Set(ByVal value As IOrder)
            AddOrder(sOrderNumber, value)
        End Set
    End Property

    ''' <summary>A copy of the list, so it may be walked while orders come and go.</summary>
    Public ReadOnly Property Orders() As List(Of IOrder) Implements IOrderCollection.Orders
        Get
            SyncLock mcolOrders
                Return New List(Of IOrder)(mcolOrders)
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property NumOrders() As Integer Implements IOrderCollection.NumOrders
        Get
            SyncLock mcolOrders
                Return mcolOrders.Count
            End SyncLock
        End Get
    End Property

End Class
