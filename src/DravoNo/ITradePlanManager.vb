Imports System.Runtime.InteropServices

''' <summary>
''' The trade plan engine: creates, edits, applies and closes the trade plans of each account and
''' symbol, its templates, baskets and throttle trades, and the option chain/finder and quick
''' trade windows.
''' </summary>
<Guid(ITradePlanManager_GUID)> _
Public Interface ITradePlanManager

    ''' <summary>
    ''' Values pair up: 0 and 1 are dollar amounts, 2 and 3 are percentages; 0 and 2 are per symbol,
    ''' 1 and 3 are per basket.
    ''' </summary>
    <Guid(enuInvestmentMethod_GUID)> _
    Enum enuInvestmentMethod
        DollarAmountPerSymbol = 0
        DollarAmountPerBasket = 1
        PercentOfBPPerSymbol = 2
        PercentOfBPPerBasket = 3
    End Enum

    ''' <summary>
    ''' Both close calls take an all flag beside a single name or ID and the account.
    ''' </summary>
    Sub CloseBasket(ByVal bAllBaskets As Boolean, ByVal sBasket As String, ByVal sAccount As String)
    Sub CloseThrottleTrades(ByVal bAllThrottleTrades As Boolean, ByVal sThrottleID As String, ByVal sAccount As String)
    Function IsBasketTrade(ByVal sBroker As String, ByVal oPosition As IPosition) As Boolean
    Function IsThrottleTrade(ByVal sBroker As String, ByVal oPosition As IPosition) As Boolean
    Sub InitTradeplans()
    ''' <summary>
    ''' The Create calls hand error text back through ByRef sError beside their Boolean result.
    ''' </summary>
    Function CreateTradePlan(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal nOrderAction As IOrder.enuOrderAction, ByVal sProfile As String, ByVal bDragging As Boolean, ByVal bAllowAutoTrade As Boolean, ByRef sError As String) As Boolean
    Function AddOrderToTradePlan(ByVal oDP As CNSDPBase, ByVal oOrder As CTypePlaceOrderDetails) As Boolean
    Function CreateTradePlanFromChart(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal oOrder As CTypePlaceOrderDetails, ByRef sError As String) As Boolean
    Function CreateTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer , ByVal dEntryPrice As Double , ByVal sProfile As String , ByVal sTemplate As String , ByVal sAccountName As String , ByVal nOrderAction As IOrder.enuOrderAction , ByVal fQuantity As Single , ByVal bApplyToPosition As Boolean , ByRef sError As String) As Boolean
    ''' <summary>
    ''' Parameters without ByVal or ByRef are ByVal in Visual Basic, so only sError comes back to
    ''' the caller here; the symbol is named by symbol and country alone, with no data series.
    ''' </summary>
    Function CreateTradePlanAutoEx(sProfile As String, sTemplate As String, sSymbol As String, sCountry As String, sAccountName As String, nOrderAction As IOrder.enuOrderAction, fQuantity As Single, ByRef sError As String) As Boolean
    Function CreateTradePlanFromFulcrum(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bEdit As Boolean, ByRef sError As String) As Boolean
    ''' <summary>
    ''' The three overloads differ by argument: one takes a template name with error text, and the
    ''' others take a template object passed ByRef, which lets the call hand back a different
    ''' object.
    ''' </summary>
    Function EditTemplate(ByVal sTemplate As String, ByVal bFulcrum As Boolean, ByRef sError As String) As Boolean
    Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByVal bFulcrum As Boolean) As Boolean
    ''' <summary>
    ''' This overload also returns the entry type through ByRef, and it takes a delegate for adding
    ''' strategy finder parameters and a flag to make the block read-only.
    ''' </summary>
    Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByRef nEntryType As ITradePlan.enuEntryType, ByVal sStrategyName As String, ByVal bFulcrum As Boolean, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, ByVal bBlockReadOnly As Boolean) As Boolean
    Function EditTradePlan(ByVal sAccount As String, ByVal oDP As CNSDPBase, ByVal dCurrentPrice As Double, ByVal bAddStop As Boolean, ByRef sError As String) As Boolean
    Sub ClearCompletedPlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Function HasActiveTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    Function NumActiveTradeplans(ByVal sAccountName As String) As Integer
    ''' <summary>
    ''' The four arrays come back ByRef, one for each part of the symbol key, beside an Integer
    ''' result.
    ''' </summary>
    Function ActiveTradeplanSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer
    ''' <summary>
    ''' ActiveTradePlan, ActiveTradePlanClone and TradePlan take the same account and four-part
    ''' symbol key.
    ''' </summary>
    Function ActiveTradePlan(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan
    Function ActiveTradePlanClone(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan
    Function TradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan
    Function CompletedPlans(ByVal sAccountName As String, ByRef aoTradePlans() As ITradePlan) As Integer
    Sub CloseEditSession(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub CloseAnyEditSession()
    ''' <summary>
    ''' The close calls narrow from no key, to an account, to an account and symbol, and each one
    ''' reports text through ByRef sError.
    ''' </summary>
    Function UnapplyTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean
    Function CloseAllTradePlans(ByRef sError As String) As Boolean
    Function CloseAllTradePlansInAccount(ByVal sAccount As String, ByRef sError As String) As Boolean
    Function CloseTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bUI As Boolean, ByRef sError As String) As Boolean
    Sub DumpOptionChain(ByVal oDP As COTDPBase, ByVal sPath As String, ByVal dDate As DateTime)
    ''' <summary>
    ''' The window info is passed ByRef, so the call may give the caller a different IWindowInfo
    ''' object.
    ''' </summary>
    Sub ShowOptionChain(ByVal oDp As COTDPBase, ByVal bAddOptionToSelectedGroup As Boolean, ByVal sGroup As String, ByVal sName As String, ByRef oWindowInfo As IWindowInfo)
    ''' <summary>
    ''' ShowOptionFinder and UpdateOptionFinder take the same data series and graph pair, and both
    ''' answer with a Boolean.
    ''' </summary>
    Function ShowOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean
    Sub ShowQuickTrade(ByVal oDP As CNSDPBase)
    Sub UpdateQuickTrade(ByVal oDP As CNSDPBase)
    Sub ShowTradeThrottle()
    Sub CloseTradeThrottle(ByVal bWarn As Boolean)
    Sub RefreshTradeThrottle()
    Function UpdateOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean
    Function TradeIDs() As List(Of Long)
    Sub CreateSpreadPlan(ByVal oTradePlan As ITradePlan, ByVal bTemplateStyle As Boolean)
    Function FindOptionPlan(ByVal oTemplate As ITradePlanTemplate, ByVal oDP As COTDPBase, ByVal nRec As Integer, ByVal bLong As Boolean, ByVal fInitialQuantity As Single) As ITradePlan
    ''' <summary>
    ''' Write-only: callers can set the brokerage database object but cannot read it back through
    ''' this interface.
    ''' </summary>
    WriteOnly Property BrokerageDB() As Object
    ReadOnly Property DefaultTemplate() As String
    ''' <summary>
    ''' As the Default property, it lets callers write manager(sChartID) to get that chart's
    ''' CGraphBase.
    ''' </summary>
    Default ReadOnly Property Item(ByVal sChartID As String) As CGraphBase
    ReadOnly Property FulcrumManager() As IFulcrumManager
    ''' <summary>
    ''' SortedList(Of String, …) keeps the throttle trades ordered by their String key.
    ''' </summary>
    ReadOnly Property ThrottleTrades() As SortedList(Of String, TypeThrottleTrade)
    ''' <summary>
    ''' The state comes back as a Structure value, so changes to its plain fields stay in the
    ''' caller's copy, while its arrays and position list are references.
    ''' </summary>
    Function TradePlanState(ByVal oDP As CNSDPBase, ByVal fLevel As Single) As ITradePlan.TypeTradePlanState
    ''' <summary>
    ''' TemplateNames has one form with no argument and one taking a template target, as Templates
    ''' does.
    ''' </summary>
    Function TemplateNames() As List(Of String)
    Function TemplateNames(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of String)
    Function TradePlanTemplate(ByVal sName As String) As ITradePlanTemplate
    Function Templates(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of ITradePlanTemplate)
    Function CloneTradePlan(ByVal oTradePlan As ITradePlan) As ITradePlan
    Function SaveTemplate(ByVal oTemplate As ITradePlanTemplate, ByRef sError As String) As Boolean
    ''' <summary>
    ''' The Adjust calls are Subs with no result, while the Replace calls return a Boolean and error
    ''' text through sError. Orders are addressed by step, condition and order, and stops by step
    ''' and condition only.
    ''' </summary>
    Sub AdjustOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal fLevel As Single, ByVal bThreshold As Boolean)
    Function ReplaceOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal fLevel As Single, ByVal bThreshold As Boolean, ByRef sError As String) As Boolean
    ''' <summary>
    ''' AdjustStop and ReplaceStop take the entry level and the initial level beside the new one,
    ''' and they take bThreshold as the order calls do.
    ''' </summary>
    Sub AdjustStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, ByVal fEntryLevel As Single, ByVal fInitialLevel As Single, ByVal fNewLevel As Single)
    Function ReplaceStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, ByVal fEntryLevel As Single, ByVal fInitialLevel As Single, ByVal fNewLevel As Single, ByRef sError As String) As Boolean
    ''' <summary>
    ''' CancelOrder takes the full order triple, while RemoveStop and ShowStopDetails take only step
    ''' and condition.
    ''' </summary>
    Sub CancelOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer)
    Sub RemoveStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer)
    Sub ShowStopDetails(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer)
    ''' <summary>
    ''' The list holds the same CPositionInfo type as TypeTradePlanState.colPositions.
    ''' </summary>
    Function GetPositionInfo(ByVal oTradePlan As ITradePlan, ByVal oDP As CNSDPBase) As List(Of CPositionInfo)
    ''' <summary>
    ''' All six arrays are ByRef, one for each symbol field plus names, so the call can fill or
    ''' replace them.
    ''' </summary>
    Sub DisplayBasketUI(ByVal sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef asName() As String)

End Interface
