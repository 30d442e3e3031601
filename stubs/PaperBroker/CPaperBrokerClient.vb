' Stand-in for a broker's connection (DravoNo.IBrokerClient), outside code that can't be had here: a
' paper broker. It keeps accounts, orders and positions in this process (and in a state file, so
' they outlast the program), fills orders against the prices it is given (the trades the data
' manager reports for the symbols it has orders in, else the symbol's last price there), and
' raises the order and position events to those who advise them: on a fill, the position's
' events come before the order's OrderExecuted.
Imports System.IO

''' <summary>
''' Orders are filled whole, at one price, and a fill can come from any of three paths: placing or
''' replacing an order, a trade passed to Price (which NotifyTrades and NotifyTick feed), or the two
''' Process calls. Order placement, replacement and cancellation, fills, prices and saves all run
''' under one lock. A filled or cancelled order moves from the working orders to the order history
''' through Retire. A position that reaches zero moves to a history manager for its underlyer. Each
''' save rewrites the state file whole, but it holds only the accounts, working orders, open
''' positions and next order number, so the order and position histories start empty on each load.
''' Country, SupportedMode, AllowNaked and PaperBased return fixed values.
''' </summary>
Public Class CPaperBrokerClient
    Implements IBrokerClient, IOTDataNotifyTicks

    Private ReadOnly msBroker As String
    Private ReadOnly moOrderSupport As IOrderSupport
    Private ReadOnly moDataManager As IDataManager
    Private ReadOnly msStateFile As String
    Private ReadOnly moLock As New Object

    Private ReadOnly moAccounts As New CPaperAccountCollection
    Private ReadOnly moOpenOrders As New CPaperOrderCollection
    Private ReadOnly moHistOrders As New CPaperOrderCollection
    Private ReadOnly moOpenConfirmations As New CPaperOrderCollection
    Private ReadOnly moHistConfirmations As New CPaperOrderCollection
    Private ReadOnly moOpenPositions As New CPaperPositionCollection
    Private ReadOnly moHistPositions As New CPaperPositionCollection
    Private ReadOnly mcolNotifications As New List(Of IOrderNotification)

    Private ReadOnly mcolBrokerNotify As New Dictionary(Of String, IBrokerEventsNotify)
    Private ReadOnly mcolAccountNotify As New Dictionary(Of String, IAccountEventsNotify)
    Private ReadOnly mcolOrderNotify As New Dictionary(Of String, IOrderEventsNotify)
    Private ReadOnly mcolNotificationNotify As New Dictionary(Of String, IOrderNotificationEventsNotify)
    Private ReadOnly mcolPositionNotify As New Dictionary(Of String, IPositionEventsNotify)

    ''' <summary>The last trade seen for each symbol (key: symbol, country, exchange, type).</summary>
    Private ReadOnly mcolLastPrices As New Dictionary(Of String, KeyValuePair(Of Double, Date))(StringComparer.OrdinalIgnoreCase)
    ''' <summary>The symbols whose trades the client is told of.</summary>
    Private ReadOnly mcolWatched As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>For trailing stops: the best price since the order was placed, by order number.</summary>
    Private ReadOnly mcolTrailExtremes As New Dictionary(Of String, Double)

    Private mnNextOrder As Integer = 1
    Private mbConnected As Boolean
    Private msUserID As String = String.Empty
    Private msPassword As String = String.Empty
    Private msHost As String = String.Empty
    Private mnPort As Integer
    Private mnClientID As Integer
    Private mnTimeout As Integer
    Private mfMaxLeverage As Single = 1
    Private msForexSpotCode As String = String.Empty
    Private msForexContributor As String = String.Empty
    Private moTradePlanManager As ITradePlanManager

    ''' <summary>
    ''' A paper broker named sBroker that accepts what oOrderSupport says it accepts, takes prices from
    ''' oDataManager, and keeps its accounts, working orders and positions in sStateFile (none when
    ''' empty), where they are read back from.
    ''' </summary>
    Public Sub New(ByVal sBroker As String, ByVal oOrderSupport As IOrderSupport, ByVal oDataManager As IDataManager, ByVal sStateFile As String)
        msBroker = sBroker
        moOrderSupport = oOrderSupport
        moDataManager = oDataManager
        msStateFile = sStateFile
        LoadState()
    End Sub

    ''' <summary>The trade plan manager that runs this broker's plans (the broker manager hands it on).</summary>
    Public Property TradePlanManager() As ITradePlanManager Implements IBrokerClient.TradePlanManager
        Get
            Return moTradePlanManager
        End Get
        Set(ByVal value As ITradePlanManager)
            moTradePlanManager = value
        End Set
    End Property

#Region "Connection"

    ''' <summary>A paper broker needs no server: connecting keeps the settings and tells those who listen.</summary>
    Public Function Connect(ByVal sUserID As String, ByVal sPassword As String, ByVal sBrokerName As String, ByVal sHost As String, ByVal nPort As Integer, _
                            ByVal nClientID As Integer, ByVal sToken As String, ByVal sTokenSecret As String, ByVal nTimeout As Integer, _
                            ByVal fMaxLeverage As Single, ByVal sForexSpotCode As String, ByVal sForexContributor As String, _
                            ByRef bUnrecoverableError As Boolean, ByRef sError As String) As Boolean Implements IBrokerClient.Connect
        msUserID = If(sUserID, String.Empty)
        msPassword = If(sPassword, String.Empty)
        msHost = If(sHost, String.Empty)
        mnPort = nPort
        mnClientID = nClientID
        mnTimeout = nTimeout
        mfMaxLeverage = If(fMaxLeverage > 0, fMaxLeverage, 1)
        msForexSpotCode = If(sForexSpotCode, String.Empty)
        msForexContributor = If(sForexContributor, String.Empty)
        mbConnected = True
        bUnrecoverableError = False
        For Each oNotify As IBrokerEventsNotify In Listeners(mcolBrokerNotify)
            oNotify.OnLogon(msBroker, True)
            oNotify.OnConnect(msBroker)
        Next
        Return True
    End Function

    Public Function Disconnect() As Boolean Implements IBrokerClient.Disconnect
        mbConnected = False
        For Each oNotify As IBrokerEventsNotify In Listeners(mcolBrokerNotify)
            oNotify.OnDisconnect(msBroker, False)
        Next
        Return True
    End Function

    Public ReadOnly Property Connected() As Boolean Implements IBrokerClient.Connected
        Get
            Return mbConnected
        End Get
    End Property

    ''' <summary>Paper trading goes with every mode of the program.</summary>
    Public Function SupportedMode(ByVal nMode As enuMode) As Boolean Implements IBrokerClient.SupportedMode
        Return True
    End Function

#End Region

#Region "Orders"

    Public Function OrderSupport() As IOrderSupport Implements IBrokerClient.OrderSupport
        Return moOrderSupport
    End Function

    ''' <summary>
    ''' Takes an order for an account the broker keeps: it is numbered, carries sOrderToken (a new one
    ''' comes back when none is given), is acknowledged, and is filled at once when the price allows.
    ''' False, with the reason in the order's message, when the account, quantity or order type is
    ''' not accepted.
    ''' </summary>
    Public Function PlaceOrder(ByVal oOrderDetails As CTypePlaceOrderDetails, ByRef sOrderToken As String) As Boolean Implements IBrokerClient.PlaceOrder
        Dim oOrder As CPaperOrder
        SyncLock moLock
            If String.IsNullOrEmpty(sOrderToken) Then sOrderToken = Guid.NewGuid().ToString("N")
            If Not moAccounts.ContainsAccount(oOrderDetails.sAccountName) Then Return False
            If oOrderDetails.fQuantity <= 0 OrElse String.IsNullOrEmpty(oOrderDetails.sSymbol) Then Return False
            If moOrderSupport IsNot Nothing AndAlso oOrderDetails.nOrderType <> IOrder.enuOrderType.enuNoOrder AndAlso _
               Not moOrderSupport.IsOrderTypeSupported(oOrderDetails.nSymbolType, oOrderDetails.nOrderType) Then Return False

            oOrder = New CPaperOrder
            With oOrder
                .OrderNumber = "P" & mnNextOrder.ToString("000000")
                mnNextOrder += 1
                .Token = sOrderToken
                .AccountName = oOrderDetails.sAccountName
                .Symbol = oOrderDetails.sSymbol
                .Country = If(oOrderDetails.sCountry, String.Empty)
                ' It prices from the symbol's daily data (its last trade, else the last day's close):
                ' its orders, and the positions they open, are in that period.
                .Periodicity = enuPeriodicity.enuPeriodDaily
                .Compression = 1
                .Exchange = If(oOrderDetails.sExchange, String.Empty)
                .SymbolType = oOrderDetails.nSymbolType
                .OptionContract = oOrderDetails.oOptionContract
                If oOrderDetails.oOptionContract IsNot Nothing Then
                    .UnderlyerSymbol = oOrderDetails.oOptionContract.UnderlyingSymbol
                    .UnderlyerSymbolType = enuSymbolType.enuSymbolTypeStock
                Else
                    .UnderlyerSymbol = .Symbol
                    .UnderlyerSymbolType = .SymbolType
                End If
                .UnderlyerCountry = .Country
                .UnderlyerExchange = .Exchange
                .OrderClass = oOrderDetails.nOrderClass
                .OrderAction = oOrderDetails.nOrderAction
                .OrderType = If(oOrderDetails.nOrderType = IOrder.enuOrderType.enuNoOrder, IOrder.enuOrderType.enuMarket, oOrderDetails.nOrderType)
                .TimeInForce = oOrderDetails.nOrderTIF
                .Route = If(oOrderDetails.sOrderRoute, String.Empty)
                .Quantity = oOrderDetails.fQuantity
                .QuantityRemaining = oOrderDetails.fQuantity
                .LimitPrice = oOrderDetails.dLimitPrice
                .StopPrice = oOrderDetails.dStopPrice
                .OrderDate = Now
                .BarSubmittedDate = PriceTime(oOrder)
                .Submitted = True
                .OrderEvent = IOrder.enuOrderEvent.enuOrderSubmitted
            End With
            SetTrail(oOrder)
            moOpenOrders.AddOrder(oOrder.OrderNumber, oOrder)
            SetPending(oOrder)
            Watch(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
            SaveState()
            RaiseOrder(oOrder, Sub(n) n.OrderSubmitted(oOrder))

            oOrder.Acknowledged = True
            oOrder.OrderEvent = IOrder.enuOrderEvent.enuOrderLive
            RaiseOrder(oOrder, Sub(n) n.OrderAcknowledged(oOrder))
            TryFill(oOrder, CurrentPrice(oOrder), PriceTime(oOrder))
        End SyncLock
        Return True
    End Function

    ''' <summary>Changes a working order's prices, quantity and type; it may then fill at once.</summary>
    Public Function ReplaceOrder(ByVal sOrderNumber As String, ByVal oOrderDetails As CTypePlaceOrderDetails, ByRef sError As String) As Boolean Implements IBrokerClient.ReplaceOrder
        SyncLock moLock
            Dim oOrder As CPaperOrder = TryCast(moOpenOrders.Order(sOrderNumber), CPaperOrder)
            If oOrder Is Nothing Then
                sError = "The order " & sOrderNumber & " is not working."
                RaiseOrderRejected(sOrderNumber)
                Return False
            End If
            If oOrderDetails.fQuantity > 0 Then
                oOrder.Quantity = oOrderDetails.fQuantity
                oOrder.QuantityRemaining = oOrderDetails.fQuantity - oOrder.QuantityFilled
            End If
            If oOrderDetails.nOrderType <> IOrder.enuOrderType.enuNoOrder Then oOrder.OrderType = oOrderDetails.nOrderType
            oOrder.LimitPrice = oOrderDetails.dLimitPrice
            oOrder.StopPrice = oOrderDetails.dStopPrice
            If oOrderDetails.nOrderTIF <> IOrder.enuTimeInForce.enuNone Then oOrder.TimeInForce = oOrderDetails.nOrderTIF
            oOrder.OrderEvent = IOrder.enuOrderEvent.enuOrderReplacePlaced
            mcolTrailExtremes.Remove(oOrder.OrderNumber)
            SetTrail(oOrder)
            SetPending(oOrder)
            SaveState()
            RaiseOrder(oOrder, Sub(n) n.OrderReplacePlaced(oOrder))
            oOrder.OrderEvent = IOrder.enuOrderEvent.enuOrderLive
            TryFill(oOrder, CurrentPrice(oOrder), PriceTime(oOrder))
        End SyncLock
        Return True
    End Function

    Private Sub RaiseOrderRejected(ByVal sOrderNumber As String)
        Dim oOrder As IOrder = moHistOrders.Order(sOrderNumber)
        If oOrder Is Nothing Then Exit Sub
        RaiseOrder(oOrder, Sub(n) n.OrderReplaceRejected(oOrder))
    End Sub

    ''' <summary>Cancels a working order; False when there is none of that number.</summary>
    Public Function CancelOrder(ByVal sOrderNumber As String, ByRef sError As String) As Boolean Implements IBrokerClient.CancelOrder
        SyncLock moLock
            Dim oOrder As CPaperOrder = TryCast(moOpenOrders.Order(sOrderNumber), CPaperOrder)
            If oOrder Is Nothing Then
                sError = "The order " & sOrderNumber & " is not working."
                Return False
            End If
            oOrder.OrderEvent = IOrder.enuOrderEvent.enuOrderCanceled
            Retire(oOrder)
            RaiseOrder(oOrder, Sub(n) n.OrderRemoved(oOrder))
        End SyncLock
        Return True
    End Function

    Private Function CancelAll(ByVal colOrders As List(Of IOrder), ByRef sError As String) As Boolean
        Dim bAll As Boolean = True
        For Each oOrder As IOrder In colOrders
            bAll = CancelOrder(oOrder.OrderNumber, sError) AndAlso bAll
        Next
        Return bAll
    End Function

    Public Function CancelOrders(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean Implements IBrokerClient.CancelOrders
        Return CancelAll(moOpenOrders.OrdersBySymbol(sAccountName, sSymbol, sCountry, sExchange, nSymbolType), sError)
    End Function

    Public Function CancelOrders(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByRef sError As String) As Boolean Implements IBrokerClient.CancelOrders
        Return CancelAll(moOpenOrders.OrdersBySymbol(sAccountName, sSymbol, sCountry), sError)
    End Function

    Public Function CancelOrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean Implements IBrokerClient.CancelOrdersByUnderlyer
        Return CancelAll(moOpenOrders.OrdersByUnderlyer(sAccountName, sSymbol, sCountry, sExchange, nSymbolType), sError)
    End Function

    Public Function CancelAllOrdersInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.CancelAllOrdersInAccount
        Return CancelAll(moOpenOrders.OrdersByAccount(sAccountName), sError)
    End Function

    ''' <summary>
    ''' Fills a working order when the price reaches it: a market order at the price, a limit order at
    ''' the price once it is at or better than the limit, a stop once the price reaches the stop (a
    ''' stop limit then as a limit), a trailing stop once the price falls back the trail offset from
    ''' its best price since it was placed.
    ''' </summary>
    Private Sub TryFill(ByVal oOrder As CPaperOrder, ByVal dPrice As Double, ByVal dTime As Date)
        Dim bBuy As Boolean = oOrder.Buys
        If dPrice <= 0 OrElse oOrder.OrderEvent = IOrder.enuOrderEvent.enuOrderExecuted OrElse Not moOpenOrders.ContainsOrder(oOrder.OrderNumber) Then Exit Sub
        oOrder.LastPrice = dPrice

        Select Case oOrder.OrderType
            Case IOrder.enuOrderType.enuLimit, IOrder.enuOrderType.enuLimitClose, IOrder.enuOrderType.enuLimitOpen, IOrder.enuOrderType.enuLimitTTO, IOrder.enuOrderType.enuCondOrdLimit
                If Not LimitReached(bBuy, dPrice, oOrder.LimitPrice) Then Exit Sub
            Case IOrder.enuOrderType.enuStopMarket, IOrder.enuOrderType.enuStopTTO, IOrder.enuOrderType.ORD_FORCESTOP, IOrder.enuOrderType.StopOnClose
                If Not StopReached(bBuy, dPrice, oOrder.StopPrice) Then Exit Sub
            Case IOrder.enuOrderType.enuStopLimit, IOrder.enuOrderType.enuStopLimitTTO, IOrder.enuOrderType.enuLimitStop
                If Not StopReached(bBuy, dPrice, oOrder.StopPrice) Then Exit Sub
                oOrder.OrderType = IOrder.enuOrderType.enuLimit
                If Not LimitReached(bBuy, dPrice, oOrder.LimitPrice) Then Exit Sub
            Case IOrder.enuOrderType.enuTrailingStop, IOrder.enuOrderType.enuStopTrail, IOrder.enuOrderType.enuMarketTrail
                Dim dBest As Double
                If Not mcolTrailExtremes.TryGetValue(oOrder.OrderNumber, dBest) Then dBest = dPrice
                dBest = If(bBuy, Math.Min(dBest, dPrice), Math.Max(dBest, dPrice))
                mcolTrailExtremes(oOrder.OrderNumber) = dBest
                oOrder.StopPrice = If(bBuy, dBest + oOrder.TrailOffset, dBest - oOrder.TrailOffset)
                If Not StopReached(bBuy, dPrice, oOrder.StopPrice) Then Exit Sub
        End Select
        Fill(oOrder, dPrice, dTime)
    End Sub

    ''' <summary>A trailing stop trails the price by the distance its stop price is from the price it is placed at.</summary>
    Private Sub SetTrail(ByVal oOrder As CPaperOrder)
        Select Case oOrder.OrderType
            Case IOrder.enuOrderType.enuTrailingStop, IOrder.enuOrderType.enuStopTrail, IOrder.enuOrderType.enuMarketTrail
                Dim dPrice As Double = CurrentPrice(oOrder)
                If dPrice > 0 AndAlso oOrder.StopPrice > 0 Then oOrder.TrailOffset = Math.Abs(dPrice - oOrder.StopPrice)
        End Select
    End Sub

    Private Shared Function LimitReached(ByVal bBuy As Boolean, ByVal dPrice As Double, ByVal dLimit As Double) As Boolean
        Return If(bBuy, dPrice <= dLimit, dPrice >= dLimit)
    End Function

    Private Shared Function StopReached(ByVal bBuy As Boolean, ByVal dPrice As Double, ByVal dStop As Double) As Boolean
        Return If(bBuy, dPrice >= dStop, dPrice <= dStop)
    End Function

    ''' <summary>
    ''' Executes the whole order at dPrice: the account's position in the symbol takes the fill
    ''' (its events first), the account's cash moves, and the order is done (OrderExecuted).
    ''' </summary>
    Private Sub Fill(ByVal oOrder As CPaperOrder, ByVal dPrice As Double, ByVal dTime As Date)
        Dim fSigned As Single = If(oOrder.Buys, oOrder.QuantityRemaining, -oOrder.QuantityRemaining)
        Dim oManager As IPositionManager = moOpenPositions.Position(oOrder.AccountName, oOrder.UnderlyerSymbol, oOrder.UnderlyerCountry, oOrder.UnderlyerExchange, oOrder.UnderlyerSymbolType)
        Dim oPosition As CPaperPosition = Nothing
        Dim bNew As Boolean

        oOrder.QuantityFilledLast = oOrder.QuantityRemaining
        oOrder.QuantityFilled += oOrder.QuantityRemaining
        oOrder.QuantityRemaining = 0
        oOrder.ExecutionPrice = dPrice
        oOrder.ExecutionDate = dTime
        oOrder.BarExecutedDate = dTime
        oOrder.OrderEvent = IOrder.enuOrderEvent.enuOrderExecuted

        If oManager Is Nothing Then
            Dim oNewManager As New CPaperPositionManager
            oNewManager.ID = CPaperPositionManager.MakeID(oOrder.AccountName, oOrder.UnderlyerSymbol, oOrder.UnderlyerCountry, oOrder.UnderlyerExchange, oOrder.UnderlyerSymbolType)
            oNewManager.AccountName = oOrder.AccountName
            oNewManager.Symbol = oOrder.UnderlyerSymbol
            oNewManager.Country = oOrder.UnderlyerCountry
            oNewManager.Exchange = oOrder.UnderlyerExchange
            oNewManager.SymbolType = oOrder.UnderlyerSymbolType
            moOpenPositions.AddPosition(oNewManager)
            oManager = oNewManager
        Else
            oPosition = TryCast(oManager.Position(oOrder.Symbol, oOrder.SymbolType), CPaperPosition)
        End If
        If oPosition Is Nothing Then
            oPosition = New CPaperPosition
            With oPosition
                .AccountName = oOrder.AccountName
                .Symbol = oOrder.Symbol
                .Country = oOrder.Country
                .Exchange = oOrder.Exchange
                .SymbolType = oOrder.SymbolType
                .UnderlyerSymbol = oOrder.UnderlyerSymbol
                .UnderlyerCountry = oOrder.UnderlyerCountry
                .UnderlyerExchange = oOrder.UnderlyerExchange
                .UnderlyerSymbolType = oOrder.UnderlyerSymbolType
                .OptionContract = oOrder.OptionContract
                .Periodicity = oOrder.Periodicity
                .Compression = oOrder.Compression
            End With
            oManager.AddPosition(oPosition)
            bNew = True
        End If
        oPosition.ApplyFill(oOrder.OrderNumber, dTime, oOrder.OrderAction, oOrder.OrderType, fSigned, dPrice)
        Retire(oOrder)
        SetPending(oOrder)

        Dim oAccount As CPaperAccount = TryCast(moAccounts.Account(oOrder.AccountName), CPaperAccount)
        If oAccount IsNot Nothing Then
            Dim colHeld As List(Of IPosition) = moOpenPositions.SubPositionsByAccount(oOrder.AccountName)
            oAccount.ApplyCash(-fSigned * dPrice, colHeld.Where(Function(p) p.AggregateQuantity > 0).Sum(Function(p) p.AggregateQuantity * p.LastPrice), _
                               colHeld.Where(Function(p) p.AggregateQuantity < 0).Sum(Function(p) p.AggregateQuantity * p.LastPrice))
        End If

        If oPosition.AggregateQuantity = 0 Then
            oManager.RemovePosition(oPosition)
            If oManager.NumPositions = 0 Then moOpenPositions.RemovePosition(oManager)
            Dim oClosed As IPositionManager = moHistPositions.Position(oManager.ID)
            If oClosed Is Nothing Then
                oClosed = oManager.Clone()
                oClosed.ClearPositions()
                moHistPositions.AddPosition(oClosed)
            End If
            oClosed.AddPosition(oPosition)
            SaveState()
            RaisePosition(Sub(n) n.PositionRemoved(oPosition))
            RaisePosition(Sub(n) n.PositionHistoryAdded(oPosition))
        Else
            SaveState()
            If bNew Then
                RaisePosition(Sub(n) n.PositionAdded(oPosition))
            Else
                RaisePosition(Sub(n) n.PositionUpdated(oPosition))
            End If
        End If
        RaiseOrder(oOrder, Sub(n) n.OrderExecuted(oOrder))
    End Sub

    ''' <summary>Moves a finished (filled or cancelled) order from the working orders to the history.</summary>
    Private Sub Retire(ByVal oOrder As CPaperOrder)
        moOpenOrders.RemoveOrder(oOrder.OrderNumber)
        moHistOrders.AddOrder(oOrder.OrderNumber, oOrder)
        mcolTrailExtremes.Remove(oOrder.OrderNumber)
        SetPending(oOrder)
        SaveState()
        RaiseOrder(oOrder, Sub(n) n.OrderHistoryAdded(oOrder))
    End Sub

    ''' <summary>The quantities the working orders would buy and sell, on the order's position (when it holds one).</summary>
    Private Sub SetPending(ByVal oOrder As IOrder)
        Dim oManager As IPositionManager = moOpenPositions.Position(oOrder.AccountName, oOrder.UnderlyerSymbol, oOrder.UnderlyerCountry, oOrder.UnderlyerExchange, oOrder.UnderlyerSymbolType)
        If oManager Is Nothing Then Exit Sub
        Dim oPosition As IPosition = oManager.Position(oOrder.Symbol, oOrder.SymbolType)
        If oPosition Is Nothing Then Exit Sub
        Dim colWorking As List(Of IOrder) = moOpenOrders.OrdersBySymbol(oOrder.AccountName, oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
        oPosition.PendingBuyQuantity = colWorking.Where(Function(o) DirectCast(o, CPaperOrder).Buys).Sum(Function(o) o.QuantityRemaining)
        oPosition.PendingSellQuantity = colWorking.Where(Function(o) Not DirectCast(o, CPaperOrder).Buys).Sum(Function(o) o.QuantityRemaining)
    End Sub

#End Region

#Region "Prices"

    Private Shared Function PriceKey(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return String.Join("|", sSymbol, sCountry, sExchange, CInt(nSymbolType).ToString())
    End Function

    ''' <summary>The order's symbol's last trade; without one, its last price at the data manager (the last quote, else the last bar's close).</summary>
    Private Function CurrentPrice(ByVal oOrder As IOrder) As Double
        Dim tLast As KeyValuePair(Of Double, Date)
        Dim dTime As Date
        Dim dPrice As Double
        If mcolLastPrices.TryGetValue(PriceKey(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType), tLast) Then Return tLast.Key
        If moDataManager Is Nothing Then Return 0
        dPrice = moDataManager.GetRTFieldValue(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType, enuField.enuFieldLast, True, dTime)
        If dPrice <= 0 Then dPrice = moDataManager.GetRTFieldValue(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType, enuField.enuFieldLast, False, dTime)
        Return dPrice
    End Function

    ''' <summary>The time of the price an order would fill at: its symbol's last trade, else now.</summary>
    Private Function PriceTime(ByVal oOrder As IOrder) As Date
        Dim tLast As KeyValuePair(Of Double, Date)
        If mcolLastPrices.TryGetValue(PriceKey(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType), tLast) Then Return tLast.Value
        Return Now
    End Function

    ''' <summary>Asks the data manager for the trades of a symbol that an order or a position is in.</summary>
    Private Sub Watch(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        Dim sKey As String = PriceKey(sSymbol, sCountry, sExchange, nSymbolType)
        If moDataManager Is Nothing OrElse mcolWatched.Contains(sKey) Then Exit Sub
        mcolWatched.Add(sKey)
        moDataManager.NotifyTicks(sSymbol, sCountry, sExchange, nSymbolType, Me)
    End Sub

    ''' <summary>Whether an order's or a position's symbol (sSymbol, sCountry, sExchange, nSymbolType) is the one named after it.</summary>
    Private Shared Function IsSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                     ByVal sOfSymbol As String, ByVal sOfCountry As String, ByVal sOfExchange As String, ByVal nOfSymbolType As enuSymbolType) As Boolean
        Return String.Equals(sSymbol, sOfSymbol, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(sCountry, sOfCountry, StringComparison.OrdinalIgnoreCase) _
               AndAlso String.Equals(sExchange, sOfExchange, StringComparison.OrdinalIgnoreCase) AndAlso nSymbolType = nOfSymbolType
    End Function

    ''' <summary>Trades of a watched symbol: each one, in turn, may fill the working orders in it.</summary>
    Public Sub NotifyTrades(ByVal oRTData As IOTRTData, ByRef afTicks() As Single, ByRef adTimes() As Date) Implements IOTDataNotifyTicks.NotifyTrades
        If afTicks Is Nothing Then Exit Sub
        For nTick As Integer = 0 To afTicks.Length - 1
            Price(oRTData.Symbol, oRTData.Country, oRTData.Exchange, oRTData.SymbolType, afTicks(nTick), If(adTimes IsNot Nothing AndAlso nTick < adTimes.Length, adTimes(nTick), Now))
        Next
    End Sub

    Public Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotifyTicks.NotifyTick
        Dim dTime As Date
        If Not bTrade OrElse moDataManager Is Nothing Then Exit Sub
        Price(oRTData.Symbol, oRTData.Country, oRTData.Exchange, oRTData.SymbolType, moDataManager.GetRTFieldValueEx(oRTData, enuField.enuFieldLast, True, dTime), dTime)
    End Sub

    ''' <summary>
    ''' A trade of a symbol at dPrice: the working orders in the symbol fill when it reaches them, and
    ''' the open positions in it take it as their last price and profit or loss.
    ''' </summary>
    Public Sub Price(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dPrice As Double, ByVal dTime As Date)
        If dPrice <= 0 Then Exit Sub
        SyncLock moLock
            mcolLastPrices(PriceKey(sSymbol, sCountry, sExchange, nSymbolType)) = New KeyValuePair(Of Double, Date)(dPrice, dTime)
            For Each oOrder As IOrder In moOpenOrders.Orders
                If IsSymbol(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType, sSymbol, sCountry, sExchange, nSymbolType) Then
                    TryFill(DirectCast(oOrder, CPaperOrder), dPrice, dTime)
                End If
            Next
            For Each oPosition As IPosition In moOpenPositions.SubPositions
                If IsSymbol(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType, sSymbol, sCountry, sExchange, nSymbolType) Then
                    DirectCast(oPosition, CPaperPosition).SetLastPrice(dPrice)
                    RaisePosition(Sub(n) n.PositionUpdatedPL(oPosition))
                End If
            Next
        End SyncLock
    End Sub

    Private ReadOnly Property NotifyTicksName() As String Implements IOTDataNotifyTicks.Name
        Get
            Return msBroker & "-PaperBroker"
        End Get
    End Property

    ''' <summary>Runs the working orders of a symbol against its current price.</summary>
    Public Sub ProcessSymbolPortfolio(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IBrokerClient.ProcessSymbolPortfolio
        SyncLock moLock
            For Each oOrder As IOrder In moOpenOrders.Orders
                If IsSymbol(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType, sSymbol, sCountry, sExchange, nSymbolType) Then
                    TryFill(DirectCast(oOrder, CPaperOrder), CurrentPrice(oOrder), PriceTime(oOrder))
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>Runs every working order against its symbol's current price.</summary>
    Public Sub ProcessEntirePortfolio(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IBrokerClient.ProcessEntirePortfolio
        SyncLock moLock
            For Each oOrder As IOrder In moOpenOrders.Orders
                TryFill(DirectCast(oOrder, CPaperOrder), CurrentPrice(oOrder), PriceTime(oOrder))
            Next
        End SyncLock
    End Sub

#End Region

#Region "Positions"

    ''' <summary>Cancels the account's orders in the underlyer and closes each of its positions in it at the market.</summary>
    Public Function CloseEntirePosition(ByVal sAccountName As String, ByVal sUnderlyer As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                        ByVal bIgnoreCancelFailure As Boolean, ByRef sError As String) As Boolean Implements IBrokerClient.CloseEntirePosition
        SyncLock moLock
            If Not CancelOrdersByUnderlyer(sAccountName, sUnderlyer, sCountry, sExchange, nSymbolType, sError) AndAlso Not bIgnoreCancelFailure Then Return False
            Dim oManager As IPositionManager = moOpenPositions.Position(sAccountName, sUnderlyer, sCountry, sExchange, nSymbolType)
            If oManager Is Nothing Then Return True
            Return CloseAll(oManager.Positions, sError)
        End SyncLock
    End Function

    Public Function CloseSubPosition(ByVal oSubPosition As IPosition, ByRef sError As String) As Boolean Implements IBrokerClient.CloseSubPosition
        Return CloseAll(New List(Of IPosition) From {oSubPosition}, sError)
    End Function

    Public Function CloseAllPositionsInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.CloseAllPositionsInAccount
        Return CloseAll(moOpenPositions.SubPositionsByAccount(sAccountName), sError)
    End Function

    Public Function CloseLongPositionsInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.CloseLongPositionsInAccount
        Return CloseAll(moOpenPositions.SubPositionsByAccount(sAccountName).FindAll(Function(p) p.AggregateQuantity > 0), sError)
    End Function

    Public Function CloseShortPositionsInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.CloseShortPositionsInAccount
        Return CloseAll(moOpenPositions.SubPositionsByAccount(sAccountName).FindAll(Function(p) p.AggregateQuantity < 0), sError)
    End Function

    Public Function CloseAllPositions(ByRef sError As String) As Boolean Implements IBrokerClient.CloseAllPositions
        Return CloseAll(moOpenPositions.SubPositions, sError)
    End Function

    ''' <summary>A market order against each position (a sale for a long one, a cover for a short one).</summary>
    Private Function CloseAll(ByVal colPositions As List(Of IPosition), ByRef sError As String) As Boolean
        Dim bAll As Boolean = True
        For Each oPosition As IPosition In colPositions
            If oPosition.AggregateQuantity = 0 Then Continue For
            Dim oDetails As New CTypePlaceOrderDetails
            oDetails.sAccountName = oPosition.AccountName
            oDetails.sSymbol = oPosition.Symbol
            oDetails.sCountry = oPosition.Country
            oDetails.sExchange = oPosition.Exchange
            oDetails.nSymbolType = oPosition.SymbolType
            oDetails.oOptionContract = oPosition.OptionContract
            oDetails.nOrderAction = If(oPosition.AggregateQuantity > 0, IOrder.enuOrderAction.enuSell, IOrder.enuOrderAction.enuCover)
            oDetails.nOrderType = IOrder.enuOrderType.enuMarket
            oDetails.nOrderTIF = IOrder.enuTimeInForce.enuDay
            oDetails.fQuantity = Math.Abs(oPosition.AggregateQuantity)
            If Not PlaceOrder(oDetails, Nothing) Then
                sError = "The position in " & oPosition.Symbol & " could not be closed."
                bAll = False
            End If
        Next
        Return bAll
    End Function

    ''' <summary>A position may be closed when no order of the account's is working in the symbol.</summary>
    Public Function SafeToClosePosition(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                        ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef sError As String) As Boolean Implements IBrokerClient.SafeToClosePosition
        If moOpenOrders.Orders.Exists(Function(o) String.Equals(o.UnderlyerSymbol, sSymbol, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(o.UnderlyerCountry, sCountry, StringComparison.OrdinalIgnoreCase)) Then
            sError = "Orders are working in " & sSymbol & "."
            Return False
        End If
        Return True
    End Function

    Public Function GetBrokerSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String Implements IBrokerClient.GetBrokerSymbol
        Return If(sSymbol, String.Empty).ToUpperInvariant()
    End Function

#End Region

#Region "Accounts"

    ''' <summary>Opens a paper account with dCash in it (the first one becomes the default).</summary>
    Public Function AddAccount(ByVal sAccountName As String, ByVal sAccountNumber As String, ByVal dCash As Double, ByRef oCommissions As ICommissions, _
                               ByVal dMargin As Double, ByVal bDefaultAccount As Boolean, ByRef sError As String) As Boolean Implements IBrokerClient.AddAccount
        If String.IsNullOrEmpty(sAccountName) Then
            sError = "An account needs a name."
            Return False
        End If
        If moAccounts.ContainsAccount(sAccountName) Then
            sError = "The account " & sAccountName & " exists."
            Return False
        End If
        Dim oAccount As New CPaperAccount
        With oAccount
            .AccountName = sAccountName
            .AccountNumber = If(sAccountNumber, sAccountName)
            .AccountType = If(dMargin > 1, IAccount.enuAccountType.enuMargin, IAccount.enuAccountType.enuCash)
            .Commissions = oCommissions
            .Margin = dMargin
            .OpeningBalance = dCash
            .MorningCash = dCash
            .PermedForEquities = True
            .PermedForOptions = True
            .Loaded = True
            .AddTransaction(Now, IAccount.enuTransactionType.enuDeposit, dCash, "Opening balance")
            .ApplyCash(dCash, 0, 0)
            .TradesToday = 0
        End With
        moAccounts.AddAccount(sAccountName, oAccount)
        If bDefaultAccount OrElse moAccounts.NumAccounts = 1 Then moAccounts.SetDefaultAccount(sAccountName)
        If moOrderSupport IsNot Nothing Then moOrderSupport.AddAccountSupport(sAccountName, dMargin, oAccount.CurrentEquity, oAccount.CurrentBP, dCash, 0)
        SaveState()
        For Each oNotify As IAccountEventsNotify In Listeners(mcolAccountNotify)
            oNotify.AccountAdded(oAccount)
        Next
        Return True
    End Function

    ''' <summary>Back to the opening balance, with no orders or positions.</summary>
    Public Function ResetAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.ResetAccount
        Dim oAccount As CPaperAccount = TryCast(moAccounts.Account(sAccountName), CPaperAccount)
        If oAccount Is Nothing Then
            sError = "There is no account " & sAccountName & "."
            Return False
        End If
        SyncLock moLock
            CancelAllOrdersInAccount(sAccountName, sError)
            For Each oManager As IPositionManager In moOpenPositions.PositionsByAccount(sAccountName)
                moOpenPositions.RemovePosition(oManager)
            Next
            oAccount.CurrentCash = 0
            oAccount.ClearTransactions()
            oAccount.AddTransaction(Now, IAccount.enuTransactionType.enuDeposit, oAccount.OpeningBalance, "Opening balance")
            oAccount.ApplyCash(oAccount.OpeningBalance, 0, 0)
            SaveState()
        End SyncLock
        For Each oNotify As IAccountEventsNotify In Listeners(mcolAccountNotify)
            oNotify.AccountUpdated(oAccount)
        Next
        Return True
    End Function

    Public Function SetDefaultAccount(ByVal sAccountName As String) As Boolean Implements IBrokerClient.SetDefaultAccount
        Dim bSet As Boolean = moAccounts.SetDefaultAccount(sAccountName)
        If bSet Then SaveState()
        Return bSet
    End Function

    Public Function DeleteAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean Implements IBrokerClient.DeleteAccount
        Dim oAccount As IAccount = moAccounts.Account(sAccountName)
        If oAccount Is Nothing Then
            sError = "There is no account " & sAccountName & "."
            Return False
        End If
        ResetAccount(sAccountName, sError)
        moAccounts.RemoveAccount(sAccountName)
        If moOrderSupport IsNot Nothing Then moOrderSupport.RemoveAccountSupport(sAccountName)
        SaveState()
        For Each oNotify As IAccountEventsNotify In Listeners(mcolAccountNotify)
            oNotify.AccountRemoved(oAccount)
        Next
        Return True
    End Function

    Public Function DeleteAllAccounts(ByRef sError As String) As Boolean Implements IBrokerClient.DeleteAllAccounts
        Dim bAll As Boolean = True
        For Each oAccount As IAccount In moAccounts.Accounts
            bAll = DeleteAccount(oAccount.AccountName, sError) AndAlso bAll
        Next
        Return bAll
    End Function

    Public ReadOnly Property DefaultAccount() As IAccount Implements IBrokerClient.DefaultAccount
        Get
            Return moAccounts.DefaultAccount
        End Get
    End Property

    Public ReadOnly Property AccountCollection() As IAccountCollection Implements IBrokerClient.AccountCollection
        Get
            Return moAccounts
        End Get
    End Property

#End Region

#Region "Plans and notifications"

    ''' <summary>A plan the broker can run: each of its orders is of a type the broker takes for the plan's symbol.</summary>
    Public Function ValidateTradePlan(ByVal oTradePlan As ITradePlan, ByRef sError As String) As Boolean Implements IBrokerClient.ValidateTradePlan
        If moOrderSupport Is Nothing Then Return True
        For Each oStep As ITradeStep In oTradePlan.Steps
            For Each oCondition As ITradeCondition In oStep.Conditions
                For Each oOrder As ITradePlanOrder In oCondition.Orders()
                    If oOrder.OrderType <> IOrder.enuOrderType.enuNoOrder AndAlso Not moOrderSupport.IsOrderTypeSupported(oTradePlan.SymbolType, oOrder.OrderType) Then
                        sError = "The paper broker does not take " & oOrder.OrderType.ToString() & " orders for " & oTradePlan.Symbol & "."
                        Return False
                    End If
                Next
            Next
        Next
        Return True
    End Function

    Public Sub AddOpenNotification(ByVal oNotification As IOrderNotification) Implements IBrokerClient.AddOpenNotification
        SyncLock mcolNotifications
            mcolNotifications.Add(oNotification)
        End SyncLock
    End Sub

    Public Sub ClearOpenNotifications(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IBrokerClient.ClearOpenNotifications
        SyncLock mcolNotifications
            mcolNotifications.Clear()
        End SyncLock
    End Sub

    Public Sub ShowNotifications() Implements IBrokerClient.ShowNotifications
        Dim colLines As New List(Of String)
        SyncLock mcolNotifications
            For Each oNotification As IOrderNotification In mcolNotifications
                colLines.Add(oNotification.ToString())
            Next
        End SyncLock
        ShowList("Notifications", colLines)
    End Sub

    ''' <summary>The paper broker has no portfolio file format of its own to import from.</summary>
    Public Sub ImportPortfolio(ByVal sDBPath As String) Implements IBrokerClient.ImportPortfolio
        Throw New NotSupportedException("The paper broker does not import portfolios.")
    End Sub

    ''' <summary>The paper broker has no settings beyond its accounts.</summary>
    Public Function EditSettings() As Boolean Implements IBrokerClient.EditSettings
        ShowAccountInfo()
        Return False
    End Function

    Public Sub ShowAccountInfo() Implements IBrokerClient.ShowAccountInfo
        ShowList("Accounts", moAccounts.Accounts.ConvertAll(Function(a) String.Format("{0}: cash {1:N2}, equity {2:N2}, buying power {3:N2}", a.AccountName, a.CurrentCash, a.CurrentEquity, a.CurrentBP)))
    End Sub

    Public Sub ShowPositionInfo() Implements IBrokerClient.ShowPositionInfo
        ShowList("Positions", moOpenPositions.SubPositions.ConvertAll(Function(p) String.Format("{0} {1}: {2} at {3:N2}", p.AccountName, p.Symbol, p.AggregateQuantity, p.EntryPrice)))
    End Sub

    Public Sub ShowOrderInfo() Implements IBrokerClient.ShowOrderInfo
        ShowList("Orders", moOpenOrders.Orders.ConvertAll(Function(o) String.Format("{0} {1} {2} {3} {4} ({5})", o.OrderNumber, o.AccountName, o.OrderAction, o.Quantity, o.Symbol, o.OrderType)))
    End Sub

    Private Sub ShowList(ByVal sTitle As String, ByVal colLines As List(Of String))
        Using oForm As New Windows.Forms.Form, oText As New Windows.Forms.TextBox
            oForm.Text = msBroker & " - " & sTitle
            oForm.Size = New Drawing.Size(480, 320)
            oText.Multiline = True
            oText.ReadOnly = True
            oText.ScrollBars = Windows.Forms.ScrollBars.Both
            oText.Dock = Windows.Forms.DockStyle.Fill
            oText.Text = String.Join(Environment.NewLine, colLines)
            oForm.Controls.Add(oText)
            oForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>Stops listening to the data manager and forgets the listeners.</summary>
    Public Sub CloseManagers() Implements IBrokerClient.CloseManagers
        If moDataManager IsNot Nothing Then
            For Each sKey As String In mcolWatched
                Dim asParts() As String = sKey.Split("|"c)
                moDataManager.UnNotifyTicks(asParts(0), asParts(1), asParts(2), CType(CInt(asParts(3)), enuSymbolType), Me)
            Next
        End If
        mcolWatched.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseManagers()
        SaveState()
    End Sub

#End Region

#Region "Listeners"

    Private Shared Function Advise(Of T)(ByVal colListeners As Dictionary(Of String, T), ByVal oNotify As T) As String
        Dim sHandle As String = Guid.NewGuid().ToString("N")
        SyncLock colListeners
            colListeners.Add(sHandle, oNotify)
        End SyncLock
        Return sHandle
    End Function

    Private Shared Sub Unadvise(Of T)(ByVal colListeners As Dictionary(Of String, T), ByVal sHandle As String)
        SyncLock colListeners
            If sHandle IsNot Nothing Then colListeners.Remove(sHandle)
        End SyncLock
    End Sub

    Private Shared Function Listeners(Of T)(ByVal colListeners As Dictionary(Of String, T)) As List(Of T)
        SyncLock colListeners
            Return New List(Of T)(colListeners.Values)
        End SyncLock
    End Function

    Private Sub RaiseOrder(ByVal oOrder As IOrder, ByVal delEvent As Action(Of IOrderEventsNotify))
        For Each oNotify As IOrderEventsNotify In Listeners(mcolOrderNotify)
            delEvent(oNotify)
        Next
    End Sub

    Private Sub RaisePosition(ByVal delEvent As Action(Of IPositionEventsNotify))
        For Each oNotify As IPositionEventsNotify In Listeners(mcolPositionNotify)
            delEvent(oNotify)
        Next
    End Sub

    Public Sub AdviseBrokerEvents(ByVal oNotify As IBrokerEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdviseBrokerEvents
        sHandle = Advise(mcolBrokerNotify, oNotify)
    End Sub

    Public Sub UnadviseBrokerEvents(ByVal sHandle As String) Implements IBrokerClient.UnadviseBrokerEvents
        Unadvise(mcolBrokerNotify, sHandle)
    End Sub

    Public Sub AdviseAccountEvents(ByVal oNotify As IAccountEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdviseAccountEvents
        sHandle = Advise(mcolAccountNotify, oNotify)
    End Sub

    Public Sub UnadviseAccountEvents(ByVal sHandle As String) Implements IBrokerClient.UnadviseAccountEvents
        Unadvise(mcolAccountNotify, sHandle)
    End Sub

    Public Sub AdviseOrderEvents(ByVal oNotify As IOrderEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdviseOrderEvents
        sHandle = Advise(mcolOrderNotify, oNotify)
    End Sub

    Public Sub UnadviseOrderEvents(ByVal sHandle As String) Implements IBrokerClient.UnadviseOrderEvents
        Unadvise(mcolOrderNotify, sHandle)
    End Sub

    Public Sub AdviseOrderNotificationEvents(ByVal oNotify As IOrderNotificationEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdviseOrderNotificationEvents
        sHandle = Advise(mcolNotificationNotify, oNotify)
    End Sub

    Public Sub UnadviseOrderNotificationEvents(ByVal sHandle As String) Implements IBrokerClient.UnadviseOrderNotificationEvents
        Unadvise(mcolNotificationNotify, sHandle)
    End Sub

    Public Sub AdvisePositionEvents(ByVal oNotify As IPositionEventsNotify, ByRef sHandle As String) Implements IBrokerClient.AdvisePositionEvents
        sHandle = Advise(mcolPositionNotify, oNotify)
    End Sub

    Public Sub UnadvisePositionEvents(ByVal sHandle As String) Implements IBrokerClient.UnadvisePositionEvents
        Unadvise(mcolPositionNotify, sHandle)
    End Sub

#End Region

#Region "State"

    ''' <summary>Writes the accounts, working orders and open positions (and the next order number) to the state file.</summary>
    Private Sub SaveState()
        If String.IsNullOrEmpty(msStateFile) Then Exit Sub
        SyncLock moLock
            Using oWriter As New BinaryWriter(File.Create(msStateFile))
                oWriter.Write(mnNextOrder)
                oWriter.Write(moAccounts.NumAccounts)
                For Each oAccount As IAccount In moAccounts.Accounts
                    oAccount.ToBinary(oWriter)
                Next
                oWriter.Write(moOpenOrders.NumOrders)
                For Each oOrder As IOrder In moOpenOrders.Orders
                    oOrder.ToBinary(oWriter)
                Next
                oWriter.Write(moOpenPositions.NumPositions)
                For Each oManager As IPositionManager In moOpenPositions.Positions
                    oManager.ToBinary(oWriter)
                Next
            End Using
        End SyncLock
    End Sub

    Private Sub LoadState()
        If String.IsNullOrEmpty(msStateFile) OrElse Not File.Exists(msStateFile) Then Exit Sub
        Using oReader As New BinaryReader(File.OpenRead(msStateFile))
            mnNextOrder = oReader.ReadInt32
            For i As Integer = 1 To oReader.ReadInt32
                Dim oAccount As New CPaperAccount
                oAccount.FromBinary(oReader)
                moAccounts.AddAccount(oAccount.AccountName, oAccount)
                If moOrderSupport IsNot Nothing Then moOrderSupport.AddAccountSupport(oAccount.AccountName, oAccount.Margin, oAccount.CurrentEquity, oAccount.CurrentBP, oAccount.OpeningBalance, 0)
            Next
            For i As Integer = 1 To oReader.ReadInt32
                Dim oOrder As New CPaperOrder
                oOrder.FromBinary(oReader)
                moOpenOrders.AddOrder(oOrder.OrderNumber, oOrder)
            Next
            For i As Integer = 1 To oReader.ReadInt32
                Dim oManager As New CPaperPositionManager
                oManager.FromBinary(oReader)
                moOpenPositions.AddPosition(oManager)
            Next
        End Using
        For Each oOrder As IOrder In moOpenOrders.Orders
            Watch(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
        Next
        For Each oPosition As IPosition In moOpenPositions.SubPositions
            Watch(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType)
        Next
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Name() As String Implements IBrokerClient.Name
        Get
            Return msBroker
        End Get
    End Property

    Public ReadOnly Property Broker() As String Implements IBrokerClient.Broker
        Get
            Return msBroker
        End Get
    End Property

    Public ReadOnly Property PaperBased() As Boolean Implements IBrokerClient.PaperBased
        Get
            Return True
        End Get
    End Property

    ''' <summary>Options are sold only against a position.</summary>
    Public ReadOnly Property AllowNaked() As Boolean Implements IBrokerClient.AllowNaked
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property OpenConfirmationCollection() As IOrderCollection Implements IBrokerClient.OpenConfirmationCollection
        Get
            Return moOpenConfirmations
        End Get
    End Property

    Public ReadOnly Property OpenOrderCollection() As IOrderCollection Implements IBrokerClient.OpenOrderCollection
        Get
            Return moOpenOrders
        End Get
    End Property

    Public ReadOnly Property HistConfirmationCollection() As IOrderCollection Implements IBrokerClient.HistConfirmationCollection
        Get
            Return moHistConfirmations
        End Get
    End Property

    Public ReadOnly Property HistOrderCollection() As IOrderCollection Implements IBrokerClient.HistOrderCollection
        Get
            Return moHistOrders
        End Get
    End Property

    Public ReadOnly Property OpenPositionCollection() As IPositionCollection Implements IBrokerClient.OpenPositionCollection
        Get
            Return moOpenPositions
        End Get
    End Property

    Public ReadOnly Property HistPositionCollection() As IPositionHistCollection Implements IBrokerClient.HistPositionCollection
        Get
            Return moHistPositions
        End Get
    End Property

    Public ReadOnly Property Country() As String Implements IBrokerClient.Country
        Get
            Return "US"
        End Get
    End Property

    Public ReadOnly Property UserID() As String Implements IBrokerClient.UserID
        Get
            Return msUserID
        End Get
    End Property

    Public ReadOnly Property Password() As String Implements IBrokerClient.Password
        Get
            Return msPassword
        End Get
    End Property

    Public ReadOnly Property Timeout() As Integer Implements IBrokerClient.Timeout
        Get
            Return mnTimeout
        End Get
    End Property

    Public ReadOnly Property Host() As String Implements IBrokerClient.Host
        Get
            Return msHost
        End Get
    End Property

    Public ReadOnly Property Port() As Integer Implements IBrokerClient.Port
        Get
            Return mnPort
        End Get
    End Property

    Public ReadOnly Property ClientID() As Integer Implements IBrokerClient.ClientID
        Get
            Return mnClientID
        End Get
    End Property

    Public ReadOnly Property UsesSeperateHost() As Boolean Implements IBrokerClient.UsesSeperateHost
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UsesForexTranslation() As Boolean Implements IBrokerClient.UsesForexTranslation
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property MaxLeverage() As Single Implements IBrokerClient.MaxLeverage
        Get
            Return mfMaxLeverage
        End Get
    End Property

    Public ReadOnly Property ForexSpotCode() As String Implements IBrokerClient.ForexSpotCode
        Get
            Return msForexSpotCode
        End Get
    End Property

    Public ReadOnly Property ForexContributor() As String Implements IBrokerClient.ForexContributor
        Get
            Return msForexContributor
        End Get
    End Property

#End Region

End Class
