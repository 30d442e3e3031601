Option Strict On
Option Explicit On

Imports System.IO
Imports DravoNo
Imports EvveRen

''' <summary>
''' A trade plan: for one account and symbol on one chart (periodicity and compression), the steps
''' it goes through. Each step has conditions; a condition places its orders and, once satisfied,
''' leads to its next step. The plan knows where it stands (current step, started, completed), the
''' quantity it trades, and its legs: the instruments its orders trade (the underlyer, calls and
''' puts), each with the position the plan expects at each step. The trade plan manager runs it
''' (ProcessPlan) and keeps it in the brokerage database (ToBinary, FromBinary).
''' </summary>
Public Class CTradePlan
    Implements DravoNo.ITradePlan

    Private msAccountName As String = String.Empty
    Private msSymbol As String = String.Empty
    Private msCountry As String = String.Empty
    Private msExchange As String = String.Empty
    Private mnSymbolType As enuSymbolType
    Private mnPeriodicity As enuPeriodicity
    Private mnCompression As Short
    Private msTPExchange As String = String.Empty
    Private msTradePlanBase As String = String.Empty
    Private mnTemplateTarget As ITradePlanTemplate.enuTemplateTarget = ITradePlanTemplate.enuTemplateTarget.enuAll
    Private mfInitialQuantity As Single
    Private mbLongSide As Boolean = True
    Private mnCurrentStep As Integer
    Private mbStarted As Boolean
    Private mdStartDate As Date
    Private mbCompleted As Boolean
    Private mdCompletedDate As Date
    Private mbCloseAllOnComplete As Boolean = True
    Private mbCustomPlan As Boolean
    Private mbUpdateInDB As Boolean
    Private mlistSteps As New List(Of ITradeStep)
    Private moOptionSearchSettings As IOptionSearchSettings = New COptionSearchSettings
    Private moOptionFinderSettings As IOptionFinderSettings = New COptionFinderSettings

#Region "Binary data, copies, comparison"

    ''' <summary>
    ''' Writes the plan without what the TradePlans row already holds (account, symbol, chart): its
    ''' base template, target, quantity and side, where it stands, its steps, then its option
    ''' search and finder settings. FromBinary reads the same order.
    ''' </summary>
    Private Sub ToBinary(ByVal oWriter As BinaryWriter) Implements ITradePlan.ToBinary
        With oWriter
            .Write(If(msTradePlanBase, String.Empty))
            .Write(CShort(mnTemplateTarget))
            .Write(mfInitialQuantity)
            .Write(mbLongSide)
            .Write(mnCurrentStep)
            .Write(mbStarted)
            .Write(mdStartDate.ToOADate())
            .Write(mbCompleted)
            .Write(mdCompletedDate.ToOADate())
            .Write(mbCloseAllOnComplete)
            .Write(mbCustomPlan)
            .Write(mlistSteps.Count)
        End With
        For Each oStep As ITradeStep In mlistSteps
            CType(oStep, CTradeStep).ToBinary(oWriter)
        Next
        moOptionSearchSettings.ToBinary(oWriter)
        moOptionFinderSettings.ToBinary(oWriter)
    End Sub

    ''' <summary>
    ''' Reads a plan written by ToBinary for the account and symbol of its row. colStops and the
    ''' utility rebuild the conditions' stops.
    ''' </summary>
    Private Sub FromBinary(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
                           ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, _
                           ByVal sTPExchange As String, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility, ByVal oReader As BinaryReader) Implements ITradePlan.FromBinary
        Dim nSteps As Integer

        msAccountName = sAccountName
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        msTPExchange = sTPExchange
        With oReader
            msTradePlanBase = .ReadString()
            mnTemplateTarget = CType(.ReadInt16(), ITradePlanTemplate.enuTemplateTarget)
            mfInitialQuantity = .ReadSingle()
            mbLongSide = .ReadBoolean()
            mnCurrentStep = .ReadInt32()
            mbStarted = .ReadBoolean()
            mdStartDate = Date.FromOADate(.ReadDouble())
            mbCompleted = .ReadBoolean()
            mdCompletedDate = Date.FromOADate(.ReadDouble())
            mbCloseAllOnComplete = .ReadBoolean()
            mbCustomPlan = .ReadBoolean()
            nSteps = .ReadInt32()
        End With
        mlistSteps.Clear()
        For nIndex As Integer = 0 To nSteps - 1
            Dim oStep As New CTradeStep
            oStep.FromBinary(oReader, colStops, oOTUtility)
            mlistSteps.Add(oStep)
        Next
        moOptionSearchSettings = New COptionSearchSettings
        moOptionSearchSettings.FromBinary(oReader)
        moOptionFinderSettings = New COptionFinderSettings
        moOptionFinderSettings.FromBinary(oReader)
        IdentifyLegs()
    End Sub

    ''' <summary>
    ''' A copy of the plan with copies of its steps, conditions and orders. Nothing when a condition
    ''' cannot be copied (its stops need the utility's stop collection).
    ''' </summary>
    Private Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradePlan Implements ITradePlan.Clone
        Dim oClone As CTradePlan = CType(Me.MemberwiseClone(), CTradePlan)
        oClone.mlistSteps = New List(Of ITradeStep)
        For Each oStep As ITradeStep In mlistSteps
            Dim oCopy As CTradeStep = CType(oStep, CTradeStep).Clone(colStops, oOTUtility)
            If oCopy Is Nothing Then Return Nothing
            oClone.mlistSteps.Add(oCopy)
        Next
        oClone.moOptionSearchSettings = moOptionSearchSettings.Clone()
        oClone.moOptionFinderSettings = moOptionFinderSettings.Clone()
        Return oClone
    End Function

    ''' <summary>
    ''' 0 when the plans match (their settings and their steps' conditions, compared in order, the
    ''' VBA rules inverted when bInvertVBAFormulae); else the first difference, compared from
    ''' oTradePlan toward this plan.
    ''' </summary>
    Private Function CompareTo(ByVal oTradePlan As ITradePlan, ByVal bInvertVBAFormulae As Boolean) As Integer Implements ITradePlan.CompareTo
        Dim n As Integer
        n = String.Compare(oTradePlan.TradePlanBase, msTradePlanBase, StringComparison.Ordinal) : If n <> 0 Then Return n
        n = oTradePlan.TemplateTarget.CompareTo(mnTemplateTarget) : If n <> 0 Then Return n
        n = oTradePlan.CloseAllOnComplete.CompareTo(mbCloseAllOnComplete) : If n <> 0 Then Return n
        n = oTradePlan.CustomPlan.CompareTo(mbCustomPlan) : If n <> 0 Then Return n
        n = oTradePlan.Steps.Count.CompareTo(mlistSteps.Count) : If n <> 0 Then Return n
        For nStep As Integer = 0 To mlistSteps.Count - 1
            Dim colOther As List(Of ITradeCondition) = oTradePlan.Steps(nStep).Conditions
            Dim colMine As List(Of ITradeCondition) = mlistSteps(nStep).Conditions
            n = colOther.Count.CompareTo(colMine.Count) : If n <> 0 Then Return n
            For nCondition As Integer = 0 To colMine.Count - 1
                n = colMine(nCondition).CompareTo(colOther(nCondition), bInvertVBAFormulae)
                If n <> 0 Then Return -n
            Next
        Next
        Return 0
    End Function

#End Region

#Region "Validation"

    ''' <summary>
    ''' Whether the plan can run: it has a step, each condition is valid (its own check), each of
    ''' its orders is valid and supported by the broker's order support for the symbol type (type,
    ''' action, time in force, route), and each next step exists. nError and sError give the first
    ''' fault. bOptionOrderWarning reports option orders on a symbol whose broker takes none.
    ''' </summary>
    Private Function Validate(ByVal oOrderSupport As IOrderSupport, ByRef bOptionOrderWarning As Boolean, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements ITradePlan.Validate
        nError = ITradePlan.enuValidationError.enuNone
        If mlistSteps.Count = 0 Then
            nError = ITradePlan.enuValidationError.enuStopReverseInvalid
            sError = TL("The trade plan has no steps.")
            Return False
        End If
        For nStep As Integer = 0 To mlistSteps.Count - 1
            For nCondition As Integer = 0 To mlistSteps(nStep).Conditions.Count - 1
                If Not ValidateCondition(mnSymbolType, nStep, nCondition, oOrderSupport, Nothing, nError, sError) Then Return False
            Next
        Next
        If HasOptionOrders AndAlso oOrderSupport IsNot Nothing Then
            bOptionOrderWarning = Not oOrderSupport.SymbolTypeSupported(enuSymbolType.enuSymbolTypeOption)
        End If
        Return True
    End Function

    Private Function ValidateCondition(ByVal nSymbolType As enuSymbolType, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal oOrderSupport As IOrderSupport, _
                                       ByVal oDP As CNSDPBase, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements ITradePlan.ValidateCondition
        Dim oCondition As ITradeCondition = mlistSteps(nStep).Conditions(nCondition)
        Dim colOrders As List(Of ITradePlanOrder) = oCondition.Orders()

        nError = ITradePlan.enuValidationError.enuNone
        If Not oCondition.ValidateCondition(nStep, nCondition, mlistSteps.Count, mbCustomPlan, sError) Then
            nError = ITradePlan.enuValidationError.enuInvalidExpression
            Return False
        End If
        If oCondition.NextStep < 0 OrElse oCondition.NextStep >= mlistSteps.Count AndAlso oCondition.NextStep <> 0 Then
            nError = ITradePlan.enuValidationError.enuStopReverseInvalid
            sError = TL("Step %1, condition %2 leads to step %3, which the plan does not have.", nStep + 1, nCondition + 1, oCondition.NextStep + 1)
            Return False
        End If
        For nOrder As Integer = 0 To colOrders.Count - 1
            Dim oOrder As ITradePlanOrder = colOrders(nOrder)
            If Not oOrder.ValidateOrder(nStep, nCondition, mlistSteps.Count, sError) Then
                nError = ITradePlan.enuValidationError.enuOrderSupportInvalid
                Return False
            End If
            If oOrderSupport IsNot Nothing Then
                Dim nOrderSymbolType As enuSymbolType = If(IsOptionOrder(oOrder), enuSymbolType.enuSymbolTypeOption, nSymbolType)
                If Not oOrderSupport.IsOrderTypeSupported(nOrderSymbolType, oOrder.OrderType) Then
                    sError = TL("Step %1, condition %2: the broker does not take %3 orders for this symbol.", nStep + 1, nCondition + 1, COrderUtils.OrderTypeToString(oOrder.OrderType))
                ElseIf Not oOrderSupport.IsOrderActionSupported(nOrderSymbolType, oOrder.OrderType, oOrder.OrderAction) Then
                    sError = TL("Step %1, condition %2: the broker does not take %3 %4 orders for this symbol.", nStep + 1, nCondition + 1, COrderUtils.OrderActionToString(oOrder.OrderAction), COrderUtils.OrderTypeToString(oOrder.OrderType))
                ElseIf Not oOrderSupport.IsOrderTIFSupported(nOrderSymbolType, oOrder.OrderType, oOrder.OrderTIF) Then
                    sError = TL("Step %1, condition %2: the broker does not take %3 orders good for %4.", nStep + 1, nCondition + 1, COrderUtils.OrderTypeToString(oOrder.OrderType), COrderUtils.OrderTIFToString(oOrder.OrderTIF))
                ElseIf Not oOrderSupport.IsOrderRouteSupported(nOrderSymbolType, oOrder.OrderType, oOrder.OrderRoute) Then
                    sError = TL("Step %1, condition %2: the broker does not take the route '%3'.", nStep + 1, nCondition + 1, oOrder.OrderRoute)
                Else
                    Continue For
                End If
                nError = ITradePlan.enuValidationError.enuOrderSupportInvalid
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Validate, and what running it needs: data for the chart and, with bCheckStops, a ready stop
    ''' for each stop condition.
    ''' </summary>
    Private Function ValidateForExecution(ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nMode As enuMode, _
                                          ByVal bCheckStops As Boolean, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements ITradePlan.ValidateForExecution
        Dim bWarning As Boolean
        If Not Validate(oOrderSupport, bWarning, nError, sError) Then Return False
        If oDP Is Nothing OrElse oDP.NumRec <= 0 Then
            nError = ITradePlan.enuValidationError.enuInvalidExpression
            sError = TL("There is no data for '%1' to run the trade plan on.", msSymbol)
            Return False
        End If
        If bCheckStops Then
            For nStep As Integer = 0 To mlistSteps.Count - 1
                For Each oCondition As ITradeCondition In mlistSteps(nStep).Conditions
                    If oCondition.VirtualType = ITradeCondition.enuVirtualType.enuStop AndAlso _
                       (oCondition.ConditionType = ITradeCondition.enuConditionType.enuVirtual OrElse oCondition.ConditionType = ITradeCondition.enuConditionType.enuBoth) AndAlso _
                       (oCondition.Stop Is Nothing OrElse Not oCondition.Stop.Compiled) Then
                        nError = ITradePlan.enuValidationError.enuInvalidExpression
                        sError = TL("The stop '%1' in step %2 is not available.", oCondition.StopInfo.sName, nStep + 1)
                        Return False
                    End If
                Next
            Next
        End If
        Return True
    End Function

#End Region

#Region "Steps"

    ''' <summary>
    ''' Makes sure the plan ends in an empty step, so that exit orders can be added after the steps
    ''' it has: a plan whose last step has conditions gets one more step.
    ''' </summary>
    Private Sub ExtendPlan(ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByVal bQuickTrade As Boolean, ByVal oOption As IOption) Implements ITradePlan.ExtendPlan
        If mlistSteps.Count = 0 OrElse mlistSteps(mlistSteps.Count - 1).Conditions.Count > 0 Then
            mlistSteps.Add(New CTradeStep)
        End If
    End Sub

    Private Sub AddTradeStep(ByVal oStep As ITradeStep) Implements ITradePlan.AddTradeStep
        mlistSteps.Add(oStep)
    End Sub

    ''' <summary>Inserts a step; conditions leading to the steps from nIndex on follow them.</summary>
    Private Sub InsertTradeStep(ByVal nIndex As Integer, ByVal oStep As ITradeStep) Implements ITradePlan.InsertTradeStep
        For Each oExisting As ITradeStep In mlistSteps
            For Each oCondition As ITradeCondition In oExisting.Conditions
                If oCondition.NextStep >= nIndex AndAlso oCondition.NextStep > 0 Then oCondition.NextStep += 1
            Next
        Next
        mlistSteps.Insert(nIndex, oStep)
        If mnCurrentStep >= nIndex AndAlso mnCurrentStep > 0 Then mnCurrentStep += 1
    End Sub

    ''' <summary>Removes a step; conditions that led to it lead nowhere, those after it follow the renumbering.</summary>
    Private Sub RemoveTradeStep(ByVal nIndex As Integer) Implements ITradePlan.RemoveTradeStep
        mlistSteps.RemoveAt(nIndex)
        For Each oExisting As ITradeStep In mlistSteps
            For Each oCondition As ITradeCondition In oExisting.Conditions
                If oCondition.NextStep = nIndex Then
                    oCondition.NextStep = 0
                ElseIf oCondition.NextStep > nIndex Then
                    oCondition.NextStep -= 1
                End If
            Next
        Next
        If mnCurrentStep > nIndex Then mnCurrentStep -= 1
        If mnCurrentStep >= mlistSteps.Count Then mnCurrentStep = Math.Max(0, mlistSteps.Count - 1)
    End Sub

    Private Sub UpdateNextStep(ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nNextStep As Integer) Implements ITradePlan.UpdateNextStep
        mlistSteps(nStep).Conditions(nCondition).NextStep = nNextStep
    End Sub

    ''' <summary>"If (condition) then (orders), go to step n" for each condition of the step, joined by "; Or ".</summary>
    Private Function GetStepSummary(ByVal nStep As Integer) As String Implements ITradePlan.GetStepSummary
        Dim colParts As New List(Of String)
        If nStep < 0 OrElse nStep >= mlistSteps.Count Then Return String.Empty
        For Each oCondition As ITradeCondition In mlistSteps(nStep).Conditions
            Dim sPart As String = oCondition.ConditionSummary()
            Dim sOrders As String = oCondition.OrdersSummary(mbStarted, mfInitialQuantity, Nothing, -1, True)
            If Not String.IsNullOrEmpty(sOrders) Then sPart = If(String.IsNullOrEmpty(sPart), sOrders, sPart & ": " & sOrders)
            If oCondition.NextStep > 0 Then sPart &= " " & TL("(then step %1)", oCondition.NextStep + 1)
            colParts.Add(sPart)
        Next
        Return String.Join("; " & TL("Or") & " ", colParts)
    End Function

#End Region

#Region "Legs"

    Private Shared Function IsOptionOrder(ByVal oOrder As ITradePlanOrder) As Boolean
        Select Case oOrder.OrderClass
            Case IOrder.enuOrderClass.enuCall, IOrder.enuOrderClass.enuPut, IOrder.enuOrderClass.ocOption
                Return True
        End Select
        Return False
    End Function

    ''' <summary>What makes two orders trade the same instrument: their class and, for options, the contract or its selection.</summary>
    Private Shared Function LegKey(ByVal oOrder As ITradePlanOrder) As String
        If Not IsOptionOrder(oOrder) Then
            Select Case oOrder.OrderClass
                Case IOrder.enuOrderClass.enuSpreadA, IOrder.enuOrderClass.enuSpreadB
                    Return CInt(oOrder.OrderClass).ToString()
            End Select
            Return "U"
        End If
        If oOrder.OptionContract IsNot Nothing Then Return "O:" & oOrder.OptionContract.Symbol
        Return String.Join("|", New String() {CInt(oOrder.OrderClass).ToString(), oOrder.OptionITM.ToString(), oOrder.OptionOffsetAmount.ToString(), _
                                             oOrder.OptionExpiration.ToString(), oOrder.OptionRoll.ToString(), oOrder.UseWeeklyOptions.ToString()})
    End Function

    Private Function AllOrders() As List(Of ITradePlanOrder)
        Dim colOrders As New List(Of ITradePlanOrder)
        For Each oStep As ITradeStep In mlistSteps
            For Each oCondition As ITradeCondition In oStep.Conditions
                colOrders.AddRange(oCondition.Orders())
            Next
        Next
        Return colOrders
    End Function

    ''' <summary>Numbers the legs: orders that trade the same instrument share a leg ID, in the order the legs first appear.</summary>
    Private Sub IdentifyLegs() Implements ITradePlan.IdentifyLegs
        Dim colKeys As New List(Of String)
        For Each oOrder As ITradePlanOrder In AllOrders()
            Dim sKey As String = LegKey(oOrder)
            Dim nLeg As Integer = colKeys.IndexOf(sKey)
            If nLeg < 0 Then
                colKeys.Add(sKey)
                nLeg = colKeys.Count - 1
            End If
            oOrder.LegID = nLeg
        Next
    End Sub

    ''' <summary>The leg an order would join: that of an order trading the same instrument, else the next new one.</summary>
    Private Function GetLegID(ByVal oOrder As ITradePlanOrder) As Integer Implements ITradePlan.GetLegID
        Dim sKey As String = LegKey(oOrder)
        IdentifyLegs()
        For Each oExisting As ITradePlanOrder In AllOrders()
            If oExisting IsNot oOrder AndAlso LegKey(oExisting) = sKey Then Return oExisting.LegID
        Next
        Return LegCount
    End Function

    Private ReadOnly Property LegCount() As Integer Implements ITradePlan.LegCount
        Get
            Dim colKeys As New HashSet(Of String)
            For Each oOrder As ITradePlanOrder In AllOrders()
                colKeys.Add(LegKey(oOrder))
            Next
            Return colKeys.Count
        End Get
    End Property

    ''' <summary>The leg of the symbol itself (not an option), or -1.</summary>
    Private ReadOnly Property UnderlyerLegID() As Integer Implements ITradePlan.UnderlyerLegID
        Get
            IdentifyLegs()
            For Each oOrder As ITradePlanOrder In AllOrders()
                If LegKey(oOrder) = "U" Then Return oOrder.LegID
            Next
            Return -1
        End Get
    End Property

    Private ReadOnly Property HasOptionOrders() As Boolean Implements ITradePlan.HasOptionOrders
        Get
            For Each oOrder As ITradePlanOrder In AllOrders()
                If IsOptionOrder(oOrder) Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>The leg's first order, by step, condition and order.</summary>
    Private Function FirstOrder(ByVal nLegID As Integer) As ITradePlanOrder Implements ITradePlan.FirstOrder
        IdentifyLegs()
        For Each oOrder As ITradePlanOrder In AllOrders()
            If oOrder.LegID = nLegID Then Return oOrder
        Next
        Return Nothing
    End Function

    Private Function FirstOrderInLeg(ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer) As Boolean Implements ITradePlan.FirstOrderInLeg
        Dim oOrder As ITradePlanOrder = mlistSteps(nStep).Conditions(nCondition).Orders()(nOrder)
        Return FirstOrder(oOrder.LegID) Is oOrder
    End Function

    ''' <summary>The leg's orders, of the current step only, and only submitted or filled ones, as asked.</summary>
    Private Function LegOrders(ByVal nLegID As Integer, ByVal bCurrentStepOnly As Boolean, ByVal bSubmittedOnly As Boolean, ByVal bFilledOnly As Boolean) As List(Of ITradePlanOrder) Implements ITradePlan.LegOrders
        Dim colOrders As New List(Of ITradePlanOrder)
        IdentifyLegs()
        For nStep As Integer = 0 To mlistSteps.Count - 1
            If bCurrentStepOnly AndAlso nStep <> mnCurrentStep Then Continue For
            For Each oCondition As ITradeCondition In mlistSteps(nStep).Conditions
                For Each oOrder As ITradePlanOrder In oCondition.Orders()
                    If oOrder.LegID <> nLegID Then Continue For
                    If bSubmittedOnly AndAlso Not oOrder.OrderSubmitted Then Continue For
                    If bFilledOnly AndAlso Not oOrder.OrderFilled Then Continue For
                    colOrders.Add(oOrder)
                Next
            Next
        Next
        Return colOrders
    End Function

    ''' <summary>The order's quantity in shares or contracts: its own, else its percent of the plan's quantity.</summary>
    Friend Function OrderQuantity(ByVal oOrder As ITradePlanOrder) As Single
        If oOrder.Quantity > 0 Then Return oOrder.Quantity
        Return Math.Abs(mfInitialQuantity) * oOrder.QuantityPercent / 100
    End Function

    Private Shared Function IsBuyAction(ByVal nAction As IOrder.enuOrderAction) As Boolean
        Return nAction = IOrder.enuOrderAction.enuBuy OrElse nAction = IOrder.enuOrderAction.enuCover
    End Function

    ''' <summary>
    ''' The conditions the plan goes through from step 0 to nStep (each leading to the next step
    ''' of the way), the shortest way; Nothing when nStep cannot be reached.
    ''' </summary>
    Private Function PathTo(ByVal nStep As Integer) As List(Of ITradeCondition)
        Dim colPrevious As New Dictionary(Of Integer, ITradeCondition)
        Dim colFrom As New Dictionary(Of Integer, Integer)
        Dim colQueue As New Queue(Of Integer)
        If nStep = 0 Then Return New List(Of ITradeCondition)
        colQueue.Enqueue(0)
        colFrom(0) = -1
        Do While colQueue.Count > 0
            Dim nAt As Integer = colQueue.Dequeue()
            If nAt < 0 OrElse nAt >= mlistSteps.Count Then Continue Do
            For Each oCondition As ITradeCondition In mlistSteps(nAt).Conditions
                Dim nNext As Integer = NextStepOf(nAt, oCondition)
                If nNext < 0 OrElse colFrom.ContainsKey(nNext) Then Continue For
                colFrom(nNext) = nAt
                colPrevious(nNext) = oCondition
                If nNext = nStep Then
                    Dim colPath As New List(Of ITradeCondition)
                    Dim nBack As Integer = nStep
                    Do While nBack <> 0
                        colPath.Insert(0, colPrevious(nBack))
                        nBack = colFrom(nBack)
                    Loop
                    Return colPath
                End If
                colQueue.Enqueue(nNext)
            Next
        Loop
        Return Nothing
    End Function

    ''' <summary>The step a condition leads to (0 means none, except from step 0, where it is step 1); -1 for none.</summary>
    Friend Function NextStepOf(ByVal nStep As Integer, ByVal oCondition As ITradeCondition) As Integer
        Dim nNext As Integer = oCondition.NextStep
        If nNext <= 0 OrElse nNext = nStep OrElse nNext >= mlistSteps.Count Then Return -1
        Return nNext
    End Function

    ''' <summary>
    ''' The position (signed: long positive) the plan expects to hold in the leg once it stands at
    ''' nStep: the orders of the conditions on its way there, each buying or selling its quantity.
    ''' </summary>
    Private Function GetExpectedLegQuantity(ByVal nLegID As Integer, ByVal nStep As Integer) As Single Implements ITradePlan.GetExpectedLegQuantity
        Dim fQuantity As Single
        Dim colPath As List(Of ITradeCondition) = PathTo(nStep)
        If colPath Is Nothing Then Return 0
        IdentifyLegs()
        For Each oCondition As ITradeCondition In colPath
            For Each oOrder As ITradePlanOrder In oCondition.Orders()
                If oOrder.LegID <> nLegID Then Continue For
                fQuantity += If(IsBuyAction(oOrder.OrderAction), 1, -1) * OrderQuantity(oOrder)
            Next
        Next
        Return fQuantity
    End Function

    ''' <summary>
    ''' The legs the plan expects to hold at nStep, by leg ID: each leg's class and option
    ''' selection (the contract at record nRec of the series when one is given), its percent of the
    ''' plan's quantity and whether it is long.
    ''' </summary>
    Private Function GetExpectedLegs(ByVal nStep As Integer, ByVal oDP As CNSDPBase, ByVal nStepStartRec As Integer) As Dictionary(Of Integer, IOrderClassInfo) Implements ITradePlan.GetExpectedLegs
        Dim colLegs As New Dictionary(Of Integer, IOrderClassInfo)
        Dim nLegs As Integer = LegCount
        For nLeg As Integer = 0 To nLegs - 1
            Dim fQuantity As Single = GetExpectedLegQuantity(nLeg, nStep)
            If fQuantity = 0 Then Continue For
            Dim oFirst As ITradePlanOrder = FirstOrder(nLeg)
            Dim oInfo As IOrderClassInfo = New COrderClassInfo
            oInfo.LegID = nLeg
            oInfo.OrderClass = oFirst.OrderClass
            oInfo.OptionExpiration = oFirst.OptionExpiration
            oInfo.OptionITM = oFirst.OptionITM
            oInfo.OptionOffsetAmount = oFirst.OptionOffsetAmount
            oInfo.OptionRoll = oFirst.OptionRoll
            oInfo.OptionContract = If(oDP Is Nothing, oFirst.OptionContract, oFirst.GetOptionContract(oDP, nStepStartRec))
            oInfo.QuantityPercent = If(mfInitialQuantity = 0, 100, Math.Abs(fQuantity) / Math.Abs(mfInitialQuantity) * 100)
            oInfo.IsLong = fQuantity > 0
            oInfo.IsLeg = True
            colLegs.Add(nLeg, oInfo)
        Next
        Return colLegs
    End Function

    ''' <summary>
    ''' The leg's latest price: where its most recently filled order filled, else where its latest
    ''' submitted order was placed, else the close at record nRec.
    ''' </summary>
    Private Function GetRecentOrderLevel(ByVal nLegID As Integer, ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Double Implements ITradePlan.GetRecentOrderLevel
        Dim oLatest As ITradePlanOrder = Nothing
        For Each oOrder As ITradePlanOrder In LegOrders(nLegID, False, False, True)
            If oLatest Is Nothing OrElse oOrder.DateExecuted >= oLatest.DateExecuted Then oLatest = oOrder
        Next
        If oLatest IsNot Nothing AndAlso oLatest.ExecutedPrice > 0 Then Return oLatest.ExecutedPrice
        oLatest = Nothing
        For Each oOrder As ITradePlanOrder In LegOrders(nLegID, False, True, False)
            If oLatest Is Nothing OrElse oOrder.DateSubmitted >= oLatest.DateSubmitted Then oLatest = oOrder
        Next
        If oLatest IsNot Nothing AndAlso oLatest.SubmittedPrice > 0 Then Return oLatest.SubmittedPrice
        If oDP Is Nothing OrElse oDP.NumRec = 0 Then Return 0
        If nRec < 0 OrElse nRec >= oDP.NumRec Then nRec = oDP.NumRec - 1
        Return oDP.Close(nRec)
    End Function

    ''' <summary>Gives the order the option selection of the first order of its leg.</summary>
    Private Sub CopyLegInfo(ByVal oOrder As ITradePlanOrder) Implements ITradePlan.CopyLegInfo
        Dim oFirst As ITradePlanOrder = FirstOrder(oOrder.LegID)
        If oFirst Is Nothing OrElse oFirst Is oOrder Then Exit Sub
        oOrder.OrderClass = oFirst.OrderClass
        oOrder.OptionContract = oFirst.OptionContract
        oOrder.OptionITM = oFirst.OptionITM
        oOrder.OptionRoll = oFirst.OptionRoll
        oOrder.OptionExpiration = oFirst.OptionExpiration
        oOrder.OptionOffset = oFirst.OptionOffset
        oOrder.OptionOffsetAmount = oFirst.OptionOffsetAmount
        oOrder.UseWeeklyOptions = oFirst.UseWeeklyOptions
    End Sub

    ''' <summary>Every order of the leg trades the contract (the one that filled).</summary>
    Private Sub SetOptionContractForLeg(ByVal oContract As IOption, ByVal nLegID As Integer) Implements ITradePlan.SetOptionContractForLeg
        For Each oOrder As ITradePlanOrder In LegOrders(nLegID, False, False, False)
            oOrder.OptionContract = oContract
        Next
    End Sub

    Private Shared Function Opposite(ByVal nAction As IOrder.enuOrderAction) As IOrder.enuOrderAction
        Select Case nAction
            Case IOrder.enuOrderAction.enuBuy : Return IOrder.enuOrderAction.enuSellShort
            Case IOrder.enuOrderAction.enuSellShort : Return IOrder.enuOrderAction.enuBuy
            Case IOrder.enuOrderAction.enuSell : Return IOrder.enuOrderAction.enuCover
            Case IOrder.enuOrderAction.enuCover : Return IOrder.enuOrderAction.enuSell
        End Select
        Return nAction
    End Function

    ''' <summary>
    ''' Makes the plan long (a buy) or short (a short sale): when the side changes, every order's
    ''' action turns into its opposite (buy and short sale, sell and cover).
    ''' </summary>
    Private Sub SetPlanDirection(ByVal nOrderAction As IOrder.enuOrderAction) Implements ITradePlan.SetPlanDirection
        Dim bLong As Boolean = IsBuyAction(nOrderAction)
        If bLong = mbLongSide Then Exit Sub
        For Each oOrder As ITradePlanOrder In AllOrders()
            oOrder.OrderAction = Opposite(oOrder.OrderAction)
        Next
        mbLongSide = bLong
    End Sub

    ''' <summary>
    ''' Gives the leg of the order at (nStep, nCondition, nOrder) the side of nOrderAction: its
    ''' opening orders buy (or sell short), its closing orders sell (or cover).
    ''' </summary>
    Private Sub SetLegDirection(ByVal nOrderAction As IOrder.enuOrderAction, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer) Implements ITradePlan.SetLegDirection
        Dim oOrder As ITradePlanOrder = mlistSteps(nStep).Conditions(nCondition).Orders()(nOrder)
        Dim bLong As Boolean = IsBuyAction(nOrderAction)
        IdentifyLegs()
        For Each oLegOrder As ITradePlanOrder In LegOrders(oOrder.LegID, False, False, False)
            Select Case oLegOrder.OrderAction
                Case IOrder.enuOrderAction.enuBuy, IOrder.enuOrderAction.enuSellShort
                    oLegOrder.OrderAction = If(bLong, IOrder.enuOrderAction.enuBuy, IOrder.enuOrderAction.enuSellShort)
                Case IOrder.enuOrderAction.enuSell, IOrder.enuOrderAction.enuCover
                    oLegOrder.OrderAction = If(bLong, IOrder.enuOrderAction.enuSell, IOrder.enuOrderAction.enuCover)
            End Select
        Next
        oOrder.OrderAction = nOrderAction
    End Sub

    ''' <summary>The second leg of a spread trades fRatio times the first: its orders' percents are scaled by the change of ratio.</summary>
    Private Sub ApplySpreadRatio(ByVal fRatio As Single) Implements ITradePlan.ApplySpreadRatio
        If fRatio <= 0 Then Exit Sub
        For Each oOrder As ITradePlanOrder In AllOrders()
            If oOrder.OrderClass = IOrder.enuOrderClass.enuSpreadB Then oOrder.QuantityPercent = 100 * fRatio
        Next
    End Sub

    ''' <summary>
    ''' The plan's quantity that gives its first entry order fQuantity (shares, or contracts of 100
    ''' for an option order): fQuantity over the order's percent.
    ''' </summary>
    Private Function DetermineInitialQuantity(ByVal fQuantity As Single) As Single Implements ITradePlan.DetermineInitialQuantity
        Dim fPercent As Single = 100
        Dim fUnit As Single = 1
        If mlistSteps.Count > 0 AndAlso mlistSteps(0).Conditions.Count > 0 AndAlso mlistSteps(0).Conditions(0).Orders().Count > 0 Then
            Dim oFirst As ITradePlanOrder = mlistSteps(0).Conditions(0).Orders()(0)
            If oFirst.QuantityPercent > 0 Then fPercent = oFirst.QuantityPercent
            If IsOptionOrder(oFirst) Then fUnit = 100
        End If
        Return fQuantity * fUnit * 100 / fPercent
    End Function

#End Region

#Region "Properties"

    Private Property Symbol() As String Implements ITradePlan.Symbol
        Get
            Return msSymbol
        End Get
        Set(ByVal value As String)
            msSymbol = value
        End Set
    End Property

    Private Property Country() As String Implements ITradePlan.Country
        Get
            Return msCountry
        End Get
        Set(ByVal value As String)
            msCountry = value
        End Set
    End Property

    Private Property Exchange() As String Implements ITradePlan.Exchange
        Get
            Return msExchange
        End Get
        Set(ByVal value As String)
            msExchange = value
        End Set
    End Property

    Private Property SymbolType() As enuSymbolType Implements ITradePlan.SymbolType
        Get
            Return mnSymbolType
        End Get
        Set(ByVal value As enuSymbolType)
            mnSymbolType = value
        End Set
    End Property

    Private Property AccountName() As String Implements ITradePlan.AccountName
        Get
            Return msAccountName
        End Get
        Set(ByVal value As String)
            msAccountName = value
        End Set
    End Property

    Private Property Periodicity() As enuPeriodicity Implements ITradePlan.Periodicity
        Get
            Return mnPeriodicity
        End Get
        Set(ByVal value As enuPeriodicity)
            mnPeriodicity = value
        End Set
    End Property

    Private Property Compression() As Short Implements ITradePlan.Compression
        Get
            Return mnCompression
        End Get
        Set(ByVal value As Short)
            mnCompression = value
        End Set
    End Property

    Private Property TPExchange() As String Implements ITradePlan.TPExchange
        Get
            Return msTPExchange
        End Get
        Set(ByVal value As String)
            msTPExchange = value
        End Set
    End Property

    Private Property TradePlanBase() As String Implements ITradePlan.TradePlanBase
        Get
            Return msTradePlanBase
        End Get
        Set(ByVal value As String)
            msTradePlanBase = value
        End Set
    End Property

    Private Property TemplateTarget() As ITradePlanTemplate.enuTemplateTarget Implements ITradePlan.TemplateTarget
        Get
            Return mnTemplateTarget
        End Get
        Set(ByVal value As ITradePlanTemplate.enuTemplateTarget)
            mnTemplateTarget = value
        End Set
    End Property

    Private Property InitialQuantity() As Single Implements ITradePlan.InitialQuantity
        Get
            Return mfInitialQuantity
        End Get
        Set(ByVal value As Single)
            mfInitialQuantity = value
        End Set
    End Property

    Private Property LongSide() As Boolean Implements ITradePlan.LongSide
        Get
            Return mbLongSide
        End Get
        Set(ByVal value As Boolean)
            mbLongSide = value
        End Set
    End Property

    Private Property CurrentStep() As Integer Implements ITradePlan.CurrentStep
        Get
            Return mnCurrentStep
        End Get
        Set(ByVal value As Integer)
            mnCurrentStep = value
        End Set
    End Property

    Private Property Started() As Boolean Implements ITradePlan.Started
        Get
            Return mbStarted
        End Get
        Set(ByVal value As Boolean)
            mbStarted = value
        End Set
    End Property

    Private Property StartDate() As Date Implements ITradePlan.StartDate
        Get
            Return mdStartDate
        End Get
        Set(ByVal value As Date)
            mdStartDate = value
        End Set
    End Property

    Private Property Completed() As Boolean Implements ITradePlan.Completed
        Get
            Return mbCompleted
        End Get
        Set(ByVal value As Boolean)
            mbCompleted = value
        End Set
    End Property

    Private Property CompletedDate() As Date Implements ITradePlan.CompletedDate
        Get
            Return mdCompletedDate
        End Get
        Set(ByVal value As Date)
            mdCompletedDate = value
        End Set
    End Property

    Private Property CloseAllOnComplete() As Boolean Implements ITradePlan.CloseAllOnComplete
        Get
            Return mbCloseAllOnComplete
        End Get
        Set(ByVal value As Boolean)
            mbCloseAllOnComplete = value
        End Set
    End Property

    Private Property CustomPlan() As Boolean Implements ITradePlan.CustomPlan
        Get
            Return mbCustomPlan
        End Get
        Set(ByVal value As Boolean)
            mbCustomPlan = value
        End Set
    End Property

    ''' <summary>Set while the plan has changes the database does not have yet.</summary>
    Private Property UpdateInDB() As Boolean Implements ITradePlan.UpdateInDB
        Get
            Return mbUpdateInDB
        End Get
        Set(ByVal value As Boolean)
            mbUpdateInDB = value
        End Set
    End Property

    Private ReadOnly Property Steps() As List(Of ITradeStep) Implements ITradePlan.Steps
        Get
            Return mlistSteps
        End Get
    End Property

    Private ReadOnly Property OptionSearchSettings() As IOptionSearchSettings Implements ITradePlan.OptionSearchSettings
        Get
            Return moOptionSearchSettings
        End Get
    End Property

    Private ReadOnly Property OptionFinderSettings() As IOptionFinderSettings Implements ITradePlan.OptionFinderSettings
        Get
            Return moOptionFinderSettings
        End Get
    End Property

#End Region

End Class
