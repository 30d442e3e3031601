' Contract for a trading condition that may watch a virtual trigger (stop, indicator, system or
' script), place orders, or both, as ConditionType and VirtualType state. It plots itself, tests
' its stop on bars or ticks, evaluates script rules, summarizes itself and its orders, and
' validates itself against its step and condition position. It also keeps ITradePlanOrder items
' that can be found by number or by token. Deserializing and cloning both take a SortedList of
' stops and an IOTUtility, so a caller must have both ready before rebuilding a condition.
Imports System.Guid, _
    System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.IO


<Guid("2B6022BC-2A30-475A-9D77-16EF45461765")> _
Public Interface ITradeCondition
    Sub ToBinary(ByVal oWriter As BinaryWriter)
    ''' <summary>
    ''' colStops has no ByVal or ByRef, which in VB means ByVal. Because SortedList is a reference
    ''' type, any change the implementation makes to the list is still seen by the caller.
    ''' </summary>
    Sub FromBinary(ByVal oReader As BinaryReader, colStops As SortedList, ByVal oOTUtility As IOTUtility)

    Sub Plot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, _
                ByVal oSystemPlot As CSystemPlotBase, ByVal oDisplaySettings As INSDisplaySettings, _
                ByVal anLongScore() As Short, ByVal anShortScore() As Short)

    Function Clone(colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradeCondition
    ''' <summary>
    ''' This CompareTo is declared here and is not IComparable's. It takes another ITradeCondition
    ''' plus a flag named for inverting script formulae.
    ''' </summary>
    Function CompareTo(ByVal oTradeCondition As ITradeCondition, ByVal bInvertVBAFormulae As Boolean) As Integer

    Function TestStop(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal bLong As Boolean, ByVal nEntryRec As Integer, _
                        ByVal dRecentOrderLevel As Double, ByVal anLongAdvisor As Short(), ByVal anShortAdvisor As Short(), _
                        ByVal aoPositions() As CPositionInfo, ByRef nExitRec As Integer, ByRef dCurrrentStopLevel As Double, _
                        ByRef dNextStopLevel As Double, ByRef bActive As Boolean, ByRef fThreshold As Single, _
                        ByRef nExitCode As Integer, ByRef bDirection As Boolean) As Boolean

    ''' <summary>
    ''' The ByRef order differs from TestStop: here fThreshold comes before bActive, and nActiveBar
    ''' takes the place of nExitCode and bDirection. Callers passing arguments by position must
    ''' follow this list.
    ''' </summary>
    Function TestTickStop(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal bLong As Boolean, ByVal nEntryRec As Integer, _
                        ByVal dRecentOrderLevel As Double, ByVal dCurrentClose As Double, ByVal anLongAdvisor As Short(), ByVal anShortAdvisor As Short(), _
                        ByVal aoPositions() As CPositionInfo, ByRef nExitRec As Integer, ByRef dCurrentStopLevel As Double, _
                        ByRef dNextStopLevel As Double, ByRef fThreshold As Single, ByRef bActive As Boolean, ByRef nActiveBar As Integer) As Boolean

    Function TestVBA(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nMode As enuMode, ByVal nStep As Integer, _
                        ByVal nCondition As Integer, ByVal nEntryRec As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short, _
                        ByRef nExitRec As Integer) As Boolean
    Function TestVBA_Strategy(ByVal sStrategyName As String, ByVal sBlockID As String, _
                              ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nStep As Integer, _
                              ByVal nCondition As Integer, ByVal nEntryRec As Integer, ByVal anLongScore() As Short, _
                              ByVal anShortScore() As Short, ByRef nExitRec As Integer) As Boolean
    ''' <summary>
    ''' This overload drops nEntryRec and nExitRec, and returns a Boolean array instead of a single
    ''' Boolean.
    ''' </summary>
    Function TestVBA_Strategy(ByVal sStrategyName As String, ByVal sBlockID As String, _
                              ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nStep As Integer, _
                              ByVal nCondition As Integer, ByVal anLongScore() As Short, _
                              ByVal anShortScore() As Short) As Boolean()

    Function ConditionSummary() As String
    Function OrdersSummary(ByVal bInTrade As Boolean, ByVal fInitialQuantity As Single, _
            ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal bShortHand As Boolean) As String

    Function ValidateCondition(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, _
                    ByVal bCustom As Boolean, ByRef sError As String) As Boolean

    Sub RefreshStopInfo()

    Function NeedsCurrentData() As Boolean
    Function HasAdjustableOrders() As Boolean
    ''' <summary>
    ''' Lookup by order number and lookup by token are separate, and RemoveOrderByNumber and
    ''' RemoveOrderByToken match them.
    ''' </summary>
    Function OrderByNumber(ByVal sOrderNumber As String) As ITradePlanOrder
    Function OrderByToken(ByVal sOrderNumber As String) As ITradePlanOrder
    Sub RemoveOrderByNumber(ByVal sOrderNumber As String)
    Sub RemoveOrderByToken(ByVal sOrderToken As String)
    Function SubmittedOrders() As List(Of ITradePlanOrder)
    Function ExecutedOrders() As List(Of ITradePlanOrder)
    Function LegOrders(ByVal nLegID As Integer) As List(Of ITradePlanOrder)
    Function Orders() As List(Of ITradePlanOrder)
    Function OrdersCopy() As List(Of ITradePlanOrder)
    Function OrdersCopyOpeningFirst() As List(Of ITradePlanOrder)
    Function OrdersCopyClosingFirst() As List(Of ITradePlanOrder)
    Function OrdersCopyLongFirst() As List(Of ITradePlanOrder)

    Sub Clean()

    Property ConditionType() As enuConditionType
    Property VirtualType() As enuVirtualType
    Property ConditionMet() As Boolean
    Property Satisfied() As Boolean
    Property DateSatisfied() As Date
    Property DateModified() As Date
    Property PriorDateModified() As Date
    Property Adjusting() As Boolean
    Property AdjustedOffset() As Double
    Property ModifiedEntry() As Double
    Property PriorModifiedEntry() As Double
    Property [Stop]() As CStopBase
    ''' <summary>
    ''' StopInfo returns a structure copy, so assigning its scalar fields changes only the copy. Its
    ''' array fields are references, however, so editing their elements can reach arrays the
    ''' implementation still holds.
    ''' </summary>
    Property StopInfo() As TypeStopInfo

    Property NextStep() As Integer
    Property VBARule() As String
    Property StopAlwaysActive() As Boolean
    Property SimBasedTesting() As Boolean
    Property TestStopDuringTradingSession() As Boolean
    Property Saved() As Boolean

    <Guid("8ED5C790-6457-49BC-BD3C-53619340DBD8")> _
    Structure TypeStopInfo
        Dim sName As String
        Dim nNumParams As Integer
        Dim asParamNames() As String
        Dim afParamValues() As Single
        Dim nEntryCalcOption As INSStops.enuEntryCalcOptions
        Dim bUseClosePrice As Boolean
        Dim nUnit As enuPriceUnit
    End Structure
    <Guid("E887CC16-952D-420C-9856-513C05A18349")> _
    Enum enuConditionType
        enuUndefined
        enuVirtual
        enuOrder
        enuBoth
        ' Names the other parts use for the members above
        ConditionType_Order = enuOrder
        ConditionType_None = enuUndefined
        enuNone = enuUndefined
        enuUnknown = enuUndefined
        CONDITION_ORDERCOND = enuOrder
        ConditionType_Stop = enuVirtual
        [Stop] = enuVirtual
        enuStopCondition = enuVirtual
        enuStopOnlyCondition = enuVirtual
        ConditionType_VirtualStopAndOrder = enuBoth
        enuTimerCondition = enuVirtual
        enuIfThenCondition = enuBoth
        enuOrderBlock = enuOrder
        ' Names of the conditions that place orders: without a virtual condition (enuOrder), or
        ' with one (enuBoth). Where a file tells two of them apart, they are the two members.
        EntryCondition = enuOrder
        ExitCondition = enuBoth
        enuPreCondition = enuOrder
        enuPositionSize = enuBoth
        Loose = enuOrder
        [Default] = enuBoth
        conditionOR = enuOrder
        MARKET = enuOrder
        enuConfirmation = enuOrder
        enuBarData = enuOrder
        enuObservation = enuBoth
        ' A script condition: the formula alone (enuVirtual), or with the orders it acts through
        VBAFormula = enuVirtual
        VBAAction = enuBoth
    End Enum
    <Guid("79A02F34-501A-4902-AACC-1E129180AD0F")> _
    Enum enuVirtualType
        enuNone = -1
        enuStop
        enuIndicator
        enuSystem
        enuVBA
        ' Names the other parts use for the members above
        None = enuNone
        vtNone = enuNone
        vtStop = enuStop
        [Stop] = enuStop
        VirtualType_Stop = enuStop
        VBA = enuVBA
        VIRTUAL_NONE = enuNone
        NoCondition = enuNone
        NoVirtual = enuNone
        TRIG_NONE = enuNone
        enuNormal = enuStop
        StopCondition = enuStop
        enuStandardStop = enuStop
        OmniScript = enuVBA
        OmniScriptCondition = enuVBA
        vtOmniScript = enuVBA
        VirtualType_OmniScript = enuVBA
        Condition = enuStop
        Scale = enuVBA
        enuVirtualPreTradeEntryCondition = enuVBA
        ' Members the other parts use that this list lacked
        VirtualType_Custom = 5
        TradePlan = 6
    End Enum
End Interface
