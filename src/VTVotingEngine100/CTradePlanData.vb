' Holds the shared working state of one trade plan as public fields with no methods, so every
' piece of code given this instance reads and writes the same values. Nothing here sets a starting
' value: references begin as Nothing, numbers at zero and flags at False.
Imports DravoNo

Friend Class CTradePlanData
	Public oStrategyOrder As COrderStrategy

	Public sStrategyName As String
	Public oBasePlan As ITradePlan
	Public oTradePlan As ITradePlan
	Public oCurrentStep As ITradeStep
	Public oCurrentCondition As ITradeCondition
	Public DataProvider As CNSDPBase
	Public TradeDataProvider As IOTDP
	''' <summary>
	''' Both sorted lists stay Nothing until a caller assigns one. SortedList keeps entries in
	''' ascending Integer key order, and its Add throws on a duplicate key.
	''' </summary>
	Public colPositions As SortedList(Of Integer, CTradePlanPosition)
	Public colOptionData As SortedList(Of Integer, IOptionContract)
	Public nPrevStep As Integer
	Public nUnderlyerLegID As Integer
	Public aoPositions As CPositionInfo()
	Public sUniqueID As String
	Public bAnyOpenPosition As Boolean
	Public nSigRec As Integer
	Public bCancelledEntry As Boolean
	Public bExpired As Boolean
	Public bLossStop As Boolean
	Public bPositionStop As Boolean
	Public nVirtualExecutedRec As Integer
	Public nVirtualExitCode As Integer
	Public nOrderExecutedRec As Integer
	Public nTimeoutRec As Integer
	Public nNextStep As Integer
	Public nStartRec As Integer
	Public nEndRec As Integer
	Public nRec As Integer
	Public nPlotEndRec As Integer
	Public tCommissions As TypeTradeCommissions
	Public nNumBarsPerYear As Integer
	Public bDirection As Boolean
	Public nNumPlanOrders As Integer
	Public dCurrentVirtualLevel As Double
	Public dCurrentOrderLevel As Double
	Public dMarketStopPrice As Double
	Public nFinalExitRec As Integer
	Public nFinalExitCode As Integer
	Public fEntryValue As Single
	''' <summary>
	''' These score arrays start as Nothing and must be created before any element is read or
	''' written.
	''' </summary>
	Public anShortScore As Short()
	Public anLongScore As Short()
	Public sCondition As String
End Class
