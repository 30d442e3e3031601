Imports System.Runtime.InteropServices

''' <summary>
''' A trade plan for one account and symbol: its steps, legs and orders, its storage as binary, and
''' its checks before it runs.
''' </summary>
<Guid(ITradePlan_GUID)> _
Public Interface ITradePlan

    ''' <summary>
    ''' etNet is 0, so a variable of this type that was never set reads as etNet.
    ''' </summary>
    <Guid(enuEntryType_GUID)> _
    Enum enuEntryType
        etNet = 0
        Longs = 1
        Shorts = 2
    End Enum

    ''' <summary>What a symbol's trade plans stand at, for the chart to draw.</summary>
    <Guid(TypeTradePlanState_GUID)> _
    Structure TypeTradePlanState
        ''' <summary>
        ''' TypeTradePlanState is a Structure, so assigning it copies every field; AddFulcrum
        ''' changes only the variable it is called on, and earlier copies keep their old count and
        ''' array.
        ''' </summary>
        Dim bActive As Boolean
        Dim sAccountName As String
        Dim tSymbolInfo As tSymbol
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim sTPExchange As String
        Dim bLong As Boolean
        Dim bPending As Boolean
        Dim bCompleted As Boolean
        Dim bEditMode As Boolean
        Dim bInPosition As Boolean
        Dim bPosition As Boolean
        Dim bFulcrum As Boolean
        Dim bHasSpreadPlan As Boolean
        Dim bOptionsOnly As Boolean
        Dim fEntryLevel As Single
        Dim fUnderlyerLevel As Single
        Dim nCurrentStep As Integer
        Dim nNumSteps As Integer
        ''' <summary>The record each step started on, by step.</summary>
        Dim anStepRecs() As Integer
        ''' <summary>
        ''' Each nNum count sits beside its array, and for fulcrums AddFulcrum keeps the count equal
        ''' to the array's length.
        ''' </summary>
        Dim nNumOrders As Integer
        Dim atOrders() As TypeTradePlanStateOrder
        Dim nNumVirtuals As Integer
        Dim atVirtuals() As TypeTradePlanStateVirtual
        Dim nNumFulcrums As Integer
        Dim atFulcrums() As TypeTradePlanStateFulcrum
        ''' <summary>The option positions and how their profit/loss curves are drawn.</summary>
        Dim colPositions As List(Of CPositionInfo)
        Dim bProfitCurve As Boolean
        Dim fProfitCurve As Single
        Dim bLossCurve As Boolean
        Dim fLossCurve As Single
        Dim bCurveLabelsPercent As Boolean
        Dim bCurveLabelsPoints As Boolean
        Dim bCurveLabelsTotalGain As Boolean
        Dim fCurveCommissions As Single
        Dim dMultiplierDate As Date
        Dim nOptionLabelJustify As IOptionFinderSettings.enuOptionLabelJustify

        ''' <summary>Appends a fulcrum to atFulcrums and counts it in nNumFulcrums.</summary>
        Sub AddFulcrum(ByVal tFulcrum As TypeTradePlanStateFulcrum)
            ' ReDim Preserve takes an upper bound, so the array grows to one more than the old
            ' count and keeps its entries. With two fulcrums it becomes indexes 0 to 2, the new
            ' one goes in 2, and the count becomes 3. Starting from Nothing and 0, it makes a
            ' one-entry array. Each call copies the whole array.
            ReDim Preserve atFulcrums(nNumFulcrums)
            atFulcrums(nNumFulcrums) = tFulcrum
            ' The count rises only after the store, so nNumFulcrums stays the index the next call
            ' writes to.
            nNumFulcrums += 1
        End Sub
    End Structure

    ''' <summary>An order of the current step as the chart shows it.</summary>
    <Guid(TypeTradePlanStateOrder_GUID)> _
    Structure TypeTradePlanStateOrder
        ''' <summary>
        ''' Step, condition and order indexes: the same triple that FirstOrderInLeg, SetLegDirection
        ''' and the manager's AdjustOrder take.
        ''' </summary>
        Dim nStepIndex As Integer
        Dim nConditionIndex As Integer
        Dim nOrderIndex As Integer
        Dim nOrderType As IOrder.enuOrderType
        Dim sAbbreviation As String
        Dim bEntry As Boolean
        Dim bPriceBased As Boolean
        Dim bSubmitted As Boolean
        Dim bFilled As Boolean
        Dim fStopLevel As Single
        Dim fLimitLevel As Single
    End Structure

    ''' <summary>A virtual condition (stop, indicator, script) of the current step as the chart shows it.</summary>
    <Guid(TypeTradePlanStateVirtual_GUID)> _
    Structure TypeTradePlanStateVirtual
        ''' <summary>
        ''' Virtuals carry a step and a condition index but no order index, which matches the
        ''' manager's stop calls that take step and condition only.
        ''' </summary>
        Dim nStepIndex As Integer
        Dim nConditionIndex As Integer
        Dim sAbbreviation As String
        Dim bActive As Boolean
        Dim bPriceBased As Boolean
        Dim bLossType As Boolean
        Dim bSaved As Boolean
        Dim bHideFlag As Boolean
        Dim bHasOrderTie As Boolean
        Dim fCurrentLevel As Single
        Dim fCurrentThreshold As Single
    End Structure

    ''' <summary>A fulcrum on the symbol as the chart shows it.</summary>
    <Guid(TypeTradePlanStateFulcrum_GUID)> _
    Structure TypeTradePlanStateFulcrum
        Dim nID As Integer
        Dim bArmed As Boolean
        Dim bEditing As Boolean
        ''' <summary>
        ''' The armed condition and the trade condition share one enum type but are kept as separate
        ''' fields.
        ''' </summary>
        Dim nArmedCondition As IFulcrum.enuFulcrumTradeCondition
        Dim nTradeCondition As IFulcrum.enuFulcrumTradeCondition
        Dim fLevel As Single
        Dim fUpperTradingLevel As Single
        Dim fLowerTradingLevel As Single
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
    End Structure

    ''' <summary>
    ''' NoError, None and enuNone are all 0, so a check against any one of them also matches the
    ''' others; 0 is also the value an unset enuValidationError holds.
    ''' </summary>
    <Guid(enuValidationError_GUID)> _
    Enum enuValidationError
        enuNone = 0
        enuInvalidExpression = 1
        enuInvalidRoute = 2
        enuOrderSupportInvalid = 3
        enuStopReverseInvalid = 4
        ' Names the other parts use for the members above
        None = enuNone
        NoError = enuNone
    End Enum

    ''' <summary>
    ''' Symbol, Country, Exchange and SymbolType form the same four-part symbol key that the host's
    ''' chart calls use.
    ''' </summary>
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    Property AccountName() As String
    Property Periodicity() As enuPeriodicity
    Property Compression() As Short
    ''' <summary>The exchange whose trading session the plan follows.</summary>
    Property TPExchange() As String
    Property TradePlanBase() As String
    Property TemplateTarget() As ITradePlanTemplate.enuTemplateTarget
    Property InitialQuantity() As Single
    Property LongSide() As Boolean
    Property CurrentStep() As Integer
    Property Started() As Boolean
    Property StartDate() As Date
    Property Completed() As Boolean
    Property CompletedDate() As Date
    Property CloseAllOnComplete() As Boolean
    Property CustomPlan() As Boolean
    Property UpdateInDB() As Boolean
    ''' <summary>
    ''' The property is read-only, but the List it returns can still be changed; AddTradeStep,
    ''' InsertTradeStep and RemoveTradeStep are the calls on the plan itself.
    ''' </summary>
    ReadOnly Property Steps() As List(Of ITradeStep)
    ReadOnly Property UnderlyerLegID() As Integer
    ReadOnly Property LegCount() As Integer
    ReadOnly Property HasOptionOrders() As Boolean
    ReadOnly Property OptionSearchSettings() As IOptionSearchSettings
    ReadOnly Property OptionFinderSettings() As IOptionFinderSettings

    ''' <summary>
    ''' Clone and FromBinary both take a stops SortedList and the host utility beside the plan's own
    ''' data.
    ''' </summary>
    Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradePlan
    ''' <summary>
    ''' FromBinary gets the account, symbol key, periodicity, compression and TPExchange as
    ''' arguments rather than from the reader, while ToBinary takes only the writer.
    ''' </summary>
    Sub FromBinary(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sTPExchange As String, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility, ByVal oReader As System.IO.BinaryReader)
    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
    ''' <summary>
    ''' The Boolean result comes with an error code and error text through ByRef, and
    ''' bOptionOrderWarning also comes back ByRef.
    ''' </summary>
    Function Validate(ByVal oOrderSupport As IOrderSupport, ByRef bOptionOrderWarning As Boolean, ByRef nError As enuValidationError, ByRef sError As String) As Boolean
    ''' <summary>
    ''' Adds the data series, the indicator library, the mode and a flag for checking stops to what
    ''' Validate takes.
    ''' </summary>
    Function ValidateForExecution(ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nMode As enuMode, ByVal bCheckStops As Boolean, ByRef nError As enuValidationError, ByRef sError As String) As Boolean
    Sub ExtendPlan(ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByVal bQuickTrade As Boolean, ByVal oOption As IOption)
    Sub IdentifyLegs()
    Function GetExpectedLegQuantity(ByVal nLegID As Integer, ByVal nStep As Integer) As Single
    ''' <summary>
    ''' The Dictionary is keyed by Integer, and the caller passes in the record the step started on.
    ''' </summary>
    Function GetExpectedLegs(ByVal nStep As Integer, ByVal oDP As CNSDPBase, ByVal nStepStartRec As Integer) As Dictionary(Of Integer, IOrderClassInfo)
    Function GetRecentOrderLevel(ByVal nLegID As Integer, ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Double
    Sub CopyLegInfo(ByVal oOrder As ITradePlanOrder)
    Sub SetOptionContractForLeg(ByVal oContract As IOption, ByVal nLegID As Integer)
    Function FirstOrder(ByVal nLegID As Integer) As ITradePlanOrder
    Function FirstOrderInLeg(ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer) As Boolean
    Function LegOrders(ByVal nLegID As Integer, ByVal bCurrentStepOnly As Boolean, ByVal bSubmittedOnly As Boolean, ByVal bFilledOnly As Boolean) As List(Of ITradePlanOrder)
    Sub SetPlanDirection(ByVal nOrderAction As IOrder.enuOrderAction)
    Sub SetLegDirection(ByVal nOrderAction As IOrder.enuOrderAction, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer)
    Sub ApplySpreadRatio(ByVal fRatio As Single)
    Function GetStepSummary(ByVal nStep As Integer) As String
    Function DetermineInitialQuantity(ByVal fQuantity As Single) As Single
    Function CompareTo(ByVal oTradePlan As ITradePlan, ByVal bInvertVBAFormulae As Boolean) As Integer
    Function ValidateCondition(ByVal nSymbolType As enuSymbolType, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByRef nError As enuValidationError, ByRef sError As String) As Boolean
    ''' <summary>
    ''' InsertTradeStep and RemoveTradeStep take an Integer position among the steps, while
    ''' AddTradeStep takes none.
    ''' </summary>
    Sub AddTradeStep(ByVal oStep As ITradeStep)
    Sub InsertTradeStep(ByVal nIndex As Integer, ByVal oStep As ITradeStep)
    Sub RemoveTradeStep(ByVal nIndex As Integer)
    Sub UpdateNextStep(ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nNextStep As Integer)
    ''' <summary>
    ''' Maps an order object to the Integer leg ID that the leg calls above take.
    ''' </summary>
    Function GetLegID(ByVal oOrder As ITradePlanOrder) As Integer

End Interface
