#Region "Enums"

#End Region ' Enums

#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

''' <summary>
''' Listener for each order lifecycle step. Every callback gets the order itself, so listeners
''' read state from it.
''' </summary>
<System.Runtime.InteropServices.Guid("B47AC6AA-5B93-4577-93B8-894CDC34EAF8")> _
Public Interface IOrderEventsNotify
	Sub OrderSubmitted(ByVal oOrder As IOrder)
	Sub OrderAcknowledged(ByVal oOrder As IOrder)
	Sub OrderExecuted(ByVal oOrder As IOrder)
	Sub OrderExecuting(ByVal oOrder As IOrder)
	Sub OrderReplacePlaced(ByVal oOrder As IOrder)
	Sub OrderReplaceRejected(ByVal oOrder As IOrder)
	Sub OrderRemoved(ByVal oOrder As IOrder)
	''' <summary>
	''' The error text arrives as its own argument and is not read from the order.
	''' </summary>
	Sub OrderSubmissionError(ByVal oOrder As IOrder, ByVal sError As String)

	Sub OrderHistoryAdded(ByVal oOrder As IOrder)
	Sub OrderHistoryRemoved(ByVal oOrder As IOrder)

	ReadOnly Property Name() As String
End Interface

''' <summary>
''' Inherits IComparable so order lists can be sorted. Nested enums are reached as
''' IOrder.enuXxx, as IOrderClassInfo does.
''' </summary>
<System.Runtime.InteropServices.Guid("19B0029B-222C-4101-B090-78D695C7E508")> _
Public Interface IOrder
	Inherits IComparable
	''' <summary>
	''' Clone returns a new order, while CopyProperties overwrites this instance from the
	''' source.
	''' </summary>
	Function Clone() As IOrder
	Sub CopyProperties(ByVal oOrderSource As IOrder)
	Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
	''' <summary>
	''' Must read exactly the fields ToBinary writes, in the same order and types, or every
	''' later field is misread.
	''' </summary>
	Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

	' DateTime values are kept in LOCAL TIME
	Property AccountName() As String
	Property Symbol() As String
	Property Country() As String
	Property Exchange() As String
	Property SymbolType() As enuSymbolType
	Property UnderlyerSymbol() As String
	Property UnderlyerCountry() As String
	Property UnderlyerExchange() As String
	Property UnderlyerSymbolType() As enuSymbolType

	Property OptionContract() As IOption

	''' <summary>
	''' Members take implicit values 0, 1, 2 and so on in declaration order. Inserting or
	''' reordering one shifts the numbers COM clients and any saved values see, so new members
	''' go at the end. The same holds for every enum below.
	''' </summary>
	<System.Runtime.InteropServices.Guid("4F0C1197-9ADC-4A87-8723-34D9894FE731")> _
	Enum enuOrderAction
		''' <summary>
		''' enuNoAction is 0, the default value of an unset field of this type.
		''' </summary>
		enuNoAction
		enuBuy
		enuSell
		enuSellShort
		enuCover
		' Names the other parts use for the members above
		Sell = enuSell
		Cover = enuCover
		Buy = enuBuy
		ORDACT_BUY = enuBuy
		ORDACT_SELL_SHORT = enuSellShort
		SellShort = enuSellShort
		OrderAction_SellShort = enuSellShort
		eBuy = enuBuy
		OrderAction_Buy = enuBuy
		OrderAction_Sell = enuSell
		oaBuy = enuBuy
		oaSell = enuSell
		oaSellShort = enuSellShort
		BuyToCover = enuCover
		ORDACT_BUY_TO_COVER = enuCover
		OrderAction_BuyToCover = enuCover
		eBuyToCover = enuCover
		oaBuyToCover = enuCover
		Buy_ToClose = enuCover
		enuBuyToClose = enuCover
		BuyToOpen = enuBuy
		Sell_ToClose = enuSell
		enuSellToClose = enuSell
		SellShortToOpen = enuSellShort
		None = enuNoAction
		enuNone = enuNoAction
		oaNone = enuNoAction
		OrderAction_Default = enuNoAction
		enuOrderActionUnknown = enuNoAction
		OrderAction_OpenLong = enuBuy
		OrderAction_OpenShort = enuSellShort
		OrderAction_CloseLong = enuSell
		OrderAction_CloseShort = enuCover
		eLong = enuBuy
		eShort = enuSellShort
	End Enum

	<System.Runtime.InteropServices.Guid("01CD2ABD-CC96-4177-A9BB-BB48111CD4F7")> _
	Enum enuOrderClass
		''' <summary>
		''' enuStockFuture is 0, so an unset order class reads as stock or future.
		''' </summary>
		enuStockFuture
		enuCall
		enuPut
		enuSpread
		enuSpreadA
		enuSpreadB
		' Names the other parts use for the members above
		[Call] = enuCall
		Put = enuPut
		Call_ = enuCall
		Equity = enuStockFuture
		EquityBuySell = enuStockFuture
		Stock = enuStockFuture
		OrderClass_Stock = enuStockFuture
		OrderClass_Future = enuStockFuture
		ocStock = enuStockFuture
		enuEquity = enuStockFuture
		ORDER_CLASS_TRADEPLANEQUITY = enuStockFuture
		CallOptionOrder = enuCall
		PutOptionOrder = enuPut
		ORDER_CLASS_TRADEPLANSPREADLEGA = enuSpreadA
		ORDER_CLASS_TRADEPLANSPREADLEGB = enuSpreadB
		oc_OptionSpread = enuSpread
		enuOptionStrategy = enuSpread
		Symbol = enuStockFuture
		' Members the other parts use that this list lacked
		PreOrder = 6
		SingleLegOrder = 7
		OptionEntry = 8
		OptionExit = 9
		OptionOfSpot = 10
		OptionOfConditionSpot = 11
		ocOption = 12
		OrderClass_SimulatedOption = 13
		ocWork = 14
		ocTradePlan = 15
		oc_OptionSpreadActual = 16
		oc_OffSetOptionSpreadActual = 17
		oc_PrimaryCompareBenchmark = 18
		oc_SecondaryCompareBenchmark = 19
		enuSimulationOrder = 20
		enuCondition = 21
		Trading = 22
		RiskManagement = 23
		NonManagement = 24
		' Names the other parts use for the members just added
		enuOptionOrder = ocOption
		OrderClass_Option = ocOption
		[Short] = enuStockFuture
	End Enum

	<System.Runtime.InteropServices.Guid("54346AEA-EF10-4D88-B41D-0426F6C89346")> _
	Enum enuOrderEvent
		''' <summary>
		''' enuOrderNotSubmitted is 0, so an order whose event was never set reads as not
		''' submitted.
		''' </summary>
		enuOrderNotSubmitted
		enuOrderAcknowleged
		enuOrderLive
		enuOrderExecuted
		enuOrderCanceled
		enuOrderRejected
		enuOrderEnter
		enuOrderRemoved
		enuOrderPriceUpdate
		enuOrderCancelRejected
		enuOrderReplacePlaced
		enuOrderReplaceRejected
		enuOrderExecuting
		enuOrderStopped
		enuOrderSubmitted
		enuOrderPendingCancel
		enuOrderExpired
		' Names the other parts use for the members above
		enuActiveOrder = enuOrderLive
		enuCancelled = enuOrderCanceled
		enuCancelledOrder = enuOrderCanceled
		enuExecutedOrder = enuOrderExecuted
		enuModifiedOrder = enuOrderReplacePlaced
		enuPartialFillOrder = enuOrderExecuting
		enuPendingOrder = enuOrderSubmitted
		enuPurgedOrder = enuOrderRemoved
		enuRejected = enuOrderRejected
		enuTrailedOrder = enuOrderPriceUpdate
		enuSuggestedOrder = enuOrderNotSubmitted
		' Members the other parts use that this list lacked
		enuReinstatedOrder = 17
	End Enum

	<System.Runtime.InteropServices.Guid("3C400123-F7AC-4462-9B7B-8F5F626C3FB7")> _
	Enum enuOrderType
		''' <summary>
		''' enuNoOrder is 0, the default of an unset order type.
		''' </summary>
		enuNoOrder
		enuAON
		enuCondOrdLimit
		enuCondOrdMarket
		enuDiscretionary
		enuHidden
		enuLimit
		enuLimitClose
		enuLimitOpen
		enuLimitTrail
		enuLimitTTO
		enuMarket
		enuMarketClose
		enuMarketOpen
		enuMarketTrail
		enuMarketTTO
		enuNormal
		enuNOW
		enuPartial
		enuPNP
		enuReserve
		enuReserveDisc
		enuReserveTTO
		enuReservePEG
		enuStopLimit
		enuStopMarket
		enuStopTTO
		enuStopLimitTTO
		enuStopTrail
		enuThru
		enuTrailingStop
		enuTTOOrder
		enuLimitStop
		enuBarOpen
		' Names the other parts use for the members above
		StopLimit = enuStopLimit
		Market = enuMarket
		OT_Market = enuMarket
		Limit = enuLimit
		otMarket = enuMarket
		LimitOnClose = enuLimitClose
		LimitOrder = enuLimit
		enuLimitOrder = enuLimit
		PriceLimit = enuLimit
		MarketOnOpen = enuMarketOpen
		eOpeningMarket = enuMarketOpen
		MarketOrder = enuMarket
		None = enuNoOrder
		ORD_NONE = enuNoOrder
		eNone = enuNoOrder
		Unknown = enuNoOrder
		[Stop] = enuStopMarket
		ORD_STOP = enuStopMarket
		StopLimitOrder = enuStopLimit
		TrailingPercent = enuTrailingStop
		MarketsNextBar = enuBarOpen
		otVirtualStop = enuStopMarket
		otVirtualLimit = enuLimit
		DefaultSetting = enuNoOrder
		MarketAuto = enuNoOrder
		Generic = enuNoOrder
		' Members the other parts use that this list lacked
		relative = 34
		ORD_FORCESTOP = 35
		StopOnClose = 36
		genuOrderContingentAlgo = 37
		GoodFillOrKill = 38
		Spread = 39
		enuOption = 40
	End Enum

	' CASH ORDER
	'  GOOD UNTIL CANCEL - Order remains open until filled or you cancel it. In almost all market interfaces, there is a 1-year GTC maximum.
	'  EXTENDED DAY - The order is good for day and night of the day it is entered. The order is Live until 6:15 pm EST that night. (e.g. buy
	'   50 shares of XYZ @ $25 Extended Day at 10 am EST, the order will sit live until 6:15 pm EST and be canceled. However, if 50 shares of XYZ
	'   trade at $25 or less during any part of the day you will be filled @ $25 (or less). Note - extended day isn't available on all stocks listed on AMEX.
	'   Normally only the actively traded stocks will have an extended day.
	'
	' FUTURES ORDER
	'  GOOD UNTIL CANCEL - Order remains open until filled or you cancel it. A 1-year GTC maximum is enforced by many exchanges.
	'  GOOD UNTIL DATE - Order remains open until filled or until the date specified at which time the order is automatically canceled.

	' OPTION ORDER
	'  GOOD UNTIL CANCEL - Order remains open until filled or you cancel it. A 1-year GTC maximum is enforced by many exchanges.
	'  GOOD UNTIL DATE - Order remains open until filled or until the date specified at which time the order is automatically canceled.
	<System.Runtime.InteropServices.Guid("7637A778-6801-4B24-87C6-0FD1102464EA")> _
	Enum enuTimeInForce
		''' <summary>
		''' enuNone is 0, the default of an unset time in force.
		''' </summary>
		enuNone
		enuDay
		enuDayNB
		enuDayPlus
		enuGTC
		enuIOC
		enuOPG
		' Names the other parts use for the members above
		tifGTC = enuGTC
		TimeInForce_DAY = enuDay
		GTC = enuGTC
		GoodTillCancel = enuGTC
		enuGoodTillCancel = enuGTC
		tifGoodUntilCanceled = enuGTC
		[Day] = enuDay
	End Enum

	<System.Runtime.InteropServices.Guid("36FBA6AB-289F-4281-A3DA-CA896222B250")> _
	Enum enuOffsetUnit
		''' <summary>
		''' enuOffsetUnitNone is 0, the default of an unset offset unit.
		''' </summary>
		enuOffsetUnitNone
		enuOffsetUnitATR
		enuOffsetUnitPercent
		enuOffsetUnitPoints
		enuOffsetVirtualLevel
		' Names the other parts use for the members above
		enuATR = enuOffsetUnitATR
		enuPercent = enuOffsetUnitPercent
		enuPoints = enuOffsetUnitPoints
		OFFSET_UNIT_NONE = enuOffsetUnitNone
		Points = enuOffsetUnitPoints
		None = enuOffsetUnitNone
		Percent = enuOffsetUnitPercent
		ATRMultiplier = enuOffsetUnitATR
		OU_POINTS = enuOffsetUnitPoints
		UnitPoint = enuOffsetUnitPoints
		NotApplicable = enuOffsetUnitNone
		Unknown = enuOffsetUnitNone
		ouVirtual = enuOffsetVirtualLevel
		OFFSET_VALUE = enuOffsetVirtualLevel
		BasedOn = enuOffsetVirtualLevel
		' Members the other parts use that this list lacked
		OFFSET_UNIT_SPECIFIC_PRICE = 5
		Broker = 6
		' Names the other parts use for the members just added
		Price = OFFSET_UNIT_SPECIFIC_PRICE
		SetPrice = OFFSET_UNIT_SPECIFIC_PRICE
		enuAbsolute = OFFSET_UNIT_SPECIFIC_PRICE
	End Enum

	<System.Runtime.InteropServices.Guid("E7B8FE86-6752-4716-BE66-9692604F19AF")> _
	Enum enuOffsetDirection
		''' <summary>
		''' No "none" member here: enuAboveClose is 0, so an unset direction reads as above
		''' close.
		''' </summary>
		enuAboveClose
		enuAboveHigh
		enuBelowClose
		enuBelowLow
		enuAbovePriorFill
		enuBelowPriorFill
		enuAboveClosePrior
		enuAboveHighPrior
		enuBelowClosePrior
		enuBelowLowPrior
		enuBelowOpen
		enuAboveOpen
		' Members the other parts use that this list lacked
		enuAbove = 12
		enuBelow = 13
		OFFSET_DIRECTION_UNSPECIFIED = 14
		OFFSET_DIRECTION_AT_MARKET = 15
		OneHundredPercent = 16
	End Enum

	Property Periodicity() As enuPeriodicity
	Property Compression() As Short
	Property PriceFactor() As Double
	Property Margin() As Double
	Property Acknowledged() As Boolean
	Property Submitted() As Boolean
	Property BarSubmittedDate() As Date
	Property BarExecutedDate() As Date
	Property OrderClass() As enuOrderClass
	Property OrderAction() As enuOrderAction
	Property ExecutionDate() As Date
	Property ExecutionPrice() As Double
	Property OrderEvent() As enuOrderEvent
	Property OrderDate() As Date
	Property OrderBeingReplaced() As IOrder
	Property OrderNumber() As String
	Property OrderType() As enuOrderType
	Property LastPrice() As Double
	Property Commission() As Double
	Property TrailOffset() As Double
	''' <summary>
	''' Quantities are Single, so fractions are allowed, but whole counts above 16,777,216
	''' (2^24) can no longer all be held exactly.
	''' </summary>
	Property Quantity() As Single
	Property QuantityFilledLast() As Single
	Property QuantityFilled() As Single
	''' <summary>
	''' Each quantity is set on its own. Keep them consistent when recording a fill, e.g.
	''' Quantity 100, QuantityFilled 40, QuantityRemaining 60.
	''' </summary>
	Property QuantityRemaining() As Single
	Property QuantityInPosition() As Single
	Property Replaceable() As Boolean
	Property Route() As String
	Property LimitPrice() As Double
	Property StopPrice() As Double
	Property StopLossType() As Boolean ' TRUE = price-based stop loss, FALSE = percent-based stop loss
	Property TimeInForce() As enuTimeInForce
	Property TimeLimit() As Integer
	Property OrderAtTime() As Date

	''' <summary>
	''' 2-way trading token
	''' </summary>
	Property Token() As String

	''' <summary>
	''' Has a message that gets displayed in trade blotters' Message field
	''' </summary>
	Property Message() As String

End Interface

''' <summary>
''' Unlike the other interfaces here, this one has no Guid attribute.
''' </summary>
Public Interface IOrderClassInfo
	Property LegID() As Integer
	Property OrderClass() As IOrder.enuOrderClass
	Property OptionExpiration() As Integer
	Property OptionITM() As Boolean
	Property OptionOffsetAmount() As Single
	Property OptionRoll() As Integer
	Property OptionContract() As IOption
	Property QuantityPercent() As Single
	Property IsLong() As Boolean
	Property IsLeg() As Boolean
End Interface

<System.Runtime.InteropServices.Guid("7DEB4558-5272-4EE6-8F29-E687BD836615")> _
Public Interface IOrderHistoryList
	Sub ClearOrders()
	Function AddOrder(ByVal oOrderHist As IOrder) As Integer
	Sub RemoveOrder(ByVal oOrderHist As IOrder)
	Sub RemoveOrderAt(ByVal nIndex As Integer)
	Function IndexOfOrder(ByVal oOrderHist As IOrder) As Integer
	Function GetOrderByNumber(ByVal sOrderNumber As String) As IOrder
	Function OrdersByAccount(ByVal sAccountNumber As String) As List(Of IOrder)

	''' <summary>
	''' Indexed by position. IOrderCollection's default property is keyed by order number
	''' instead.
	''' </summary>
	Default Property Order(ByVal nIndex As Integer) As IOrder
	ReadOnly Property Orders() As List(Of IOrder)
	ReadOnly Property NumOrders() As Integer
End Interface

''' <summary>
''' Keyed by order number. AddOrder takes the key apart from the order, so the key need not
''' match oOrder.OrderNumber unless the caller passes it.
''' </summary>
<System.Runtime.InteropServices.Guid("12E9AA49-E6A1-4C59-B215-13B2A94D9C37")> _
Public Interface IOrderCollection
	Sub ClearOrders()
	Sub RemoveOrder(ByVal sOrderNumber As String)
	Function ContainsOrder(ByVal sOrderNumber As String) As Boolean

	Function ContainsOrders(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		   ByVal nSymbolType As enuSymbolType) As Boolean
	Function ContainsOrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		   ByVal nSymbolType As enuSymbolType) As Boolean

	Sub AddOrder(ByVal sOrderNumber As String, ByVal oOrder As IOrder)

	Function OrdersByAccount(ByVal sAccountName As String) As List(Of IOrder)

	Function OrderByToken(ByVal sOrderToken As String) As IOrder

	Function OrdersBySymbol(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		   ByVal nSymbolType As enuSymbolType) As List(Of IOrder)

	''' <summary>
	''' Shorter overload without exchange and symbol type.
	''' </summary>
	Function OrdersBySymbol(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String) As List(Of IOrder)

	Function OrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		   ByVal nSymbolType As enuSymbolType) As List(Of IOrder)

	Function ExecutedOrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		   ByVal nSymbolType As enuSymbolType, ByVal dStartDate As Date) As List(Of IOrder)

	''' <summary>
	''' Fills a ByRef array for callers that cannot take List(Of IOrder), because generic types
	''' are not exposed to COM.
	''' </summary>
	Function OrdersVB6(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		   ByVal nSymbolType As enuSymbolType, ByRef aoOrders() As IOrder) As Integer

	''' <summary>
	''' Returns its data through four ByRef arrays, the same way OrdersVB6 does for COM callers.
	''' </summary>
	Function GetSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, _
		   ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

	Default Property Order(ByVal sOrderNumber As String) As IOrder
	ReadOnly Property Orders() As List(Of IOrder)
	ReadOnly Property NumOrders() As Integer
End Interface

#End Region ' Interface Definitions
