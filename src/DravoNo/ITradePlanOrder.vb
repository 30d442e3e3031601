Imports System.Runtime.InteropServices

''' <summary>
''' One order of a trade plan step: what it does (type, class, action, time in force, route, leg),
''' how its stop and limit prices are set (offset, unit, direction), how much of the plan's quantity
''' it trades, for option legs which contract it picks, and what became of it at the broker.
''' </summary>
<Guid(ITradePlanOrder_GUID)> _
Public Interface ITradePlanOrder

    Property OrderType() As IOrder.enuOrderType
    Property OrderClass() As IOrder.enuOrderClass
    Property OrderAction() As IOrder.enuOrderAction
    Property OrderTIF() As IOrder.enuTimeInForce
    Property OrderRoute() As String
    Property LegID() As Integer
    Property Quantity() As Single
    Property QuantityPercent() As Single
    Property AllorNone() As Boolean
    Property StopOffset() As Double
    Property StopOffsetUnit() As IOrder.enuOffsetUnit
    Property StopOffsetDirection() As IOrder.enuOffsetDirection
    Property LimitOffset() As Double
    Property LimitOffsetUnit() As IOrder.enuOffsetUnit
    Property LimitOffsetDirection() As IOrder.enuOffsetDirection
    Property AdjustedOffset() As Double
    Property Adjusting() As Boolean
    Property ATRPeriods() As Integer
    Property TimeLimit() As Integer
    Property TriggerAtTime() As Boolean
    Property TriggerTime() As Date
    Property OptionContract() As IOption
    Property OptionITM() As Boolean
    Property OptionRoll() As Integer
    Property OptionExpiration() As Integer
    Property OptionOffset() As Integer
    Property OptionOffsetAmount() As Single
    Property UseWeeklyOptions() As Boolean
    Property OrderNumber() As String
    Property OrderToken() As String
    Property Token() As String
    Property OrderEvent() As IOrder.enuOrderEvent
    Property OrderSubmitted() As Boolean
    Property OrderFilled() As Boolean
    Property OrderError() As Boolean
    Property DateSubmitted() As Date
    Property DateExecuted() As Date
    Property SubmittedPrice() As Double
    Property SubmittedStopPrice() As Double
    Property ExecutedPrice() As Double

    Function Clone() As ITradePlanOrder
    Function CompareTo(ByVal oOrder As ITradePlanOrder) As Integer
    Function ValidateOrder(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, ByRef sError As String) As Boolean
    Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
    Function GetOptionContract(ByVal oDP As CNSDPBase, ByVal nRec As Integer) As IOption
    Function OrderSummary(ByVal bInTrade As Boolean, ByVal fInitialQuantity As Single, ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal bShortHand As Boolean) As String

End Interface
