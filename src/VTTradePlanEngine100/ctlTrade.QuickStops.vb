' Manages the quick-stop panel of the trade control, which lets a user attach simple always-active
' stop conditions to the next step of a custom plan that has not started. InitQuickStops syncs the
' checkboxes with the stops already in the selected step. AddQuickStop, DeleteQuickStop,
' UpdateQuickStop and UpdateQuickStopOrders edit that step's conditions and match stops by their
' StopInfo name, compared case-insensitively. Each of these edits works on the step chosen in
' ctlNextConditions, and new orders are built from the plan's expected legs, so that step index
' must be valid before any of them runs. Event handlers are detached while controls are set from
' code and reattached afterwards. AdjustLayout stacks the panels vertically and clears the
' price-based quick stops when step 0 has no option orders.
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTIndicators100.modIndicatorUtils
Imports DravoNo.modOTError
Imports DravoNo.modGlobals
Imports VTTradePlanEngine100.CTradePlanUtils
Imports VTReportingEngine100.modReportingProcess
Imports VTTradePlanEngine100.modTradePlanEngine

Partial Public Class ctlTrade
  Inherits DravoNo.ctlBase

#Region " Private Classes "

  ''' <summary>
  ''' Bundles a step, condition and order index. The constructor does not set CanHighlight, so it
  ''' stays False until it is assigned.
  ''' </summary>
  Private Class CTag
    Public StepIndex As Integer
    Public ConditionIndex As Integer
    Public OrderIndex As Integer
    Public CanHighlight As Boolean

    Public Sub New(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal nOrderIndex As Integer)
      StepIndex = nStepIndex
      ConditionIndex = nConditionIndex
      OrderIndex = nOrderIndex
    End Sub
  End Class

#End Region

#Region "ctlTrade"

#Region " Initialization and Termination "

#End Region

#Region " Control Population and Initialization "

  ''' <summary>
  ''' Pairs a stop's display name with its ProgID. Each getter is wrapped so that a native exception
  ''' passing the filter is logged instead of propagated. In that case the getter falls through and
  ''' returns Nothing.
  ''' </summary>
  Public Class CStopInfo
    Public Sub New(ByVal sName As String, ByVal sProgID As String)
      msName = sName
      msProgID = sProgID
    End Sub

    Private msName As String
    Public Property Name() As String
      Get
        Dim sNativeExceptionInfo As String = String.Empty
        Try
          Return msName
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
      End Get
      Set(ByVal Value As String)
        msName = Value
      End Set
    End Property

    Private msProgID As String
    Public Property ProgID() As String
      Get
        Dim sNativeExceptionInfo As String = String.Empty
        Try
          Return msProgID
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
      End Get
      Set(ByVal Value As String)
        msProgID = Value
      End Set
    End Property

  End Class

  Private Sub InitQuickStops()

    'disable events
    Me.EnableQuickStopUIEvents(False)

    Dim bCanChangeQuickStops As Boolean
    Try
      ' Quick stops are editable only on a custom plan that has not started and only when
      ' ctlNextConditions has a step selected. A Step below zero leaves every flag False and the
      ' panel hidden.
      bCanChangeQuickStops = Not Me.moTradePlan.Started AndAlso Me.moTradePlan.CustomPlan AndAlso Me.ctlNextConditions.Step >= 0

      Dim bDownTrailing As Boolean
      Dim bUpTrailing As Boolean
      Dim bAbovePrice As Boolean
      Dim bBelowPrice As Boolean
      Dim bFixedProfit As Boolean
      Dim bFixedLoss As Boolean
      Dim bTrailingProfit As Boolean

      If bCanChangeQuickStops Then
        Dim oStep As ITradeStep = Me.moTradePlan.Steps.Item(Me.ctlNextConditions.Step)
        Dim oCondition As ITradeCondition
        ' Trailing-type stops count as present only when StopAlwaysActive is set, while fixed and
        ' price stops count whatever that flag is. The position variants map to the same checkbox
        ' as their plain counterparts.
        For Each oCondition In oStep.Conditions
          If oCondition.ConditionType = ITradeCondition.enuConditionType.Stop AndAlso Not oCondition.Stop Is Nothing Then
            If (StrComp(oCondition.StopInfo.sName, "Simple Trailing Profit Stop", CompareMethod.Text) = 0) OrElse (StrComp(oCondition.StopInfo.sName, "Simple Position Trailing Profit Stop", CompareMethod.Text) = 0) Then
              If oCondition.StopAlwaysActive Then bTrailingProfit = True
            ElseIf (StrComp(oCondition.StopInfo.sName, "Fixed Loss Stop", CompareMethod.Text) = 0) OrElse (StrComp(oCondition.StopInfo.sName, "Position Fixed Loss Stop", CompareMethod.Text) = 0) Then
              bFixedLoss = True
            ElseIf (StrComp(oCondition.StopInfo.sName, "Fixed Profit Stop", CompareMethod.Text) = 0) OrElse (StrComp(oCondition.StopInfo.sName, "Position Fixed Profit Stop", CompareMethod.Text) = 0) Then
              bFixedProfit = True
            ElseIf StrComp(oCondition.StopInfo.sName, "Below Price Stop", CompareMethod.Text) = 0 Then
              bBelowPrice = True
            ElseIf StrComp(oCondition.StopInfo.sName, "Above Price Stop", CompareMethod.Text) = 0 Then
              bAbovePrice = True
            ElseIf StrComp(oCondition.StopInfo.sName, "Up Trailing Stop", CompareMethod.Text) = 0 Then
              If oCondition.StopAlwaysActive Then bUpTrailing = True
            ElseIf StrComp(oCondition.StopInfo.sName, "Down Trailing Stop", CompareMethod.Text) = 0 Then
              If oCondition.StopAlwaysActive Then bDownTrailing = True
            End If
          End If
        Next oCondition
        ' Boxes are only cleared here, never set. A box whose stop is missing is unchecked, and a
        ' box whose stop is present keeps the state it already had. Because the handlers are
        ' detached, clearing a box does not run its CheckedChanged handler.
        If Not bFixedLoss Then Me.chkQuickFixedLoss.Checked = False
        If Not bFixedProfit Then Me.chkQuickFixedProfit.Checked = False
        If Not bTrailingProfit Then Me.chkQuickTrailingProfit.Checked = False
        If Not bBelowPrice Then Me.chkQuickFixedBelowPrice.Checked = False
        If Not bAbovePrice Then Me.chkQuickFixedAbovePrice.Checked = False
        If Not bUpTrailing Then Me.chkQuickUpTrailing.Checked = False
        If Not bDownTrailing Then Me.chkQuickDownTrailing.Checked = False
      End If

    Finally
      ' Reattached in Finally so the handlers come back even if reading the step throws.
      Me.EnableQuickStopUIEvents(True)
    End Try

    Me.fraQuickStops.Enabled = bCanChangeQuickStops
    Me.fraQuickStops.Visible = bCanChangeQuickStops
    ' Underlyer frame visibility is changed only for users authorized for the options module;
    ' otherwise it keeps its current visibility.
    If goSecurity.AuthorizedOptionsModule() Then Me.fraQuickStopsUnderlyer.Visible = bCanChangeQuickStops

  End Sub

  ''' <summary>
  ''' Calls must alternate between False and True. AddHandler run twice attaches the same delegate
  ''' twice, and each change would then run its handler twice.
  ''' </summary>
  Private Sub EnableQuickStopUIEvents(ByVal bEnable As Boolean)
    If bEnable Then
      AddHandler Me.chkQuickFixedLoss.CheckedChanged, AddressOf Me.chkQuickFixedLoss_CheckedChanged
      AddHandler Me.chkQuickFixedProfit.CheckedChanged, AddressOf Me.chkQuickFixedProfit_CheckedChanged
      AddHandler Me.chkQuickTrailingProfit.CheckedChanged, AddressOf Me.chkQuickTrailingProfit_CheckedChanged
      AddHandler Me.chkQuickFixedBelowPrice.CheckedChanged, AddressOf Me.chkQuickFixedBelowPrice_CheckedChanged
      AddHandler Me.chkQuickFixedAbovePrice.CheckedChanged, AddressOf Me.chkQuickFixedAbovePrice_CheckedChanged
      AddHandler Me.chkQuickUpTrailing.CheckedChanged, AddressOf Me.chkQuickUpTrailing_CheckedChanged
      AddHandler Me.chkQuickDownTrailing.CheckedChanged, AddressOf Me.chkQuickDownTrailing_CheckedChanged

      AddHandler Me.txtQuickPercentFixedLoss.TextChanged, AddressOf Me.txtQuickPointsFixedLoss_TextChanged
      AddHandler Me.txtQuickPercentFixedProfit.TextChanged, AddressOf Me.txtQuickPointsFixedProfit_TextChanged
      AddHandler Me.txtQuickPercentTrailingProfit.TextChanged, AddressOf Me.txtQuickPointsTrailingProfit_TextChanged
      AddHandler Me.txtQuickPointsFixedBelow.TextChanged, AddressOf Me.txtQuickPointsFixedBelow_TextChanged
      AddHandler Me.txtQuickPointsFixedAbove.TextChanged, AddressOf Me.txtQuickPointsFixedAbove_TextChanged
      AddHandler Me.txtQuickPointsUpTrailing.TextChanged, AddressOf Me.txtQuickPointsUpTrailing_TextChanged
      AddHandler Me.txtQuickPointsDownTrailing.TextChanged, AddressOf Me.txtQuickPointsDownTrailing_TextChanged
    Else
      RemoveHandler Me.chkQuickFixedLoss.CheckedChanged, AddressOf Me.chkQuickFixedLoss_CheckedChanged
      RemoveHandler Me.chkQuickFixedProfit.CheckedChanged, AddressOf Me.chkQuickFixedProfit_CheckedChanged
      RemoveHandler Me.chkQuickTrailingProfit.CheckedChanged, AddressOf Me.chkQuickTrailingProfit_CheckedChanged
      RemoveHandler Me.chkQuickFixedBelowPrice.CheckedChanged, AddressOf Me.chkQuickFixedBelowPrice_CheckedChanged
      RemoveHandler Me.chkQuickFixedAbovePrice.CheckedChanged, AddressOf Me.chkQuickFixedAbovePrice_CheckedChanged
      RemoveHandler Me.chkQuickUpTrailing.CheckedChanged, AddressOf Me.chkQuickUpTrailing_CheckedChanged
      RemoveHandler Me.chkQuickDownTrailing.CheckedChanged, AddressOf Me.chkQuickDownTrailing_CheckedChanged

      RemoveHandler Me.txtQuickPercentFixedLoss.TextChanged, AddressOf Me.txtQuickPointsFixedLoss_TextChanged
      RemoveHandler Me.txtQuickPercentFixedProfit.TextChanged, AddressOf Me.txtQuickPointsFixedProfit_TextChanged
      RemoveHandler Me.txtQuickPercentTrailingProfit.TextChanged, AddressOf Me.txtQuickPointsTrailingProfit_TextChanged
      RemoveHandler Me.txtQuickPointsFixedBelow.TextChanged, AddressOf Me.txtQuickPointsFixedBelow_TextChanged
      RemoveHandler Me.txtQuickPointsFixedAbove.TextChanged, AddressOf Me.txtQuickPointsFixedAbove_TextChanged
      RemoveHandler Me.txtQuickPointsUpTrailing.TextChanged, AddressOf Me.txtQuickPointsUpTrailing_TextChanged
      RemoveHandler Me.txtQuickPointsDownTrailing.TextChanged, AddressOf Me.txtQuickPointsDownTrailing_TextChanged
    End If
  End Sub

  ''' <summary>
  ''' Builds a new always-active stop condition for the step selected in ctlNextConditions and
  ''' appends it to that step. sStop must be a key of mcolQuickStops, whose entry is passed to
  ''' CreateStop, and fPoints becomes the stop's points parameter. With bNotifyUI False only the
  ''' plan and maoPositions change, and the caller must refresh the display itself.
  ''' </summary>
  Private Sub AddQuickStop(ByVal sStop As String, ByVal fPoints As Single, ByVal bNotifyUI As Boolean)
    Dim nStepIndex As Integer = Me.ctlNextConditions.Step
    Dim oStep As ITradeStep = Me.moTradePlan.Steps.Item(nStepIndex)
    Dim oCondition As ITradeCondition = New CTradeCondition()
    oCondition.ConditionType = ITradeCondition.enuConditionType.Stop
    oCondition.VirtualType = ITradeCondition.enuVirtualType.None
    oCondition.NextStep = 0 'always leave the step the condition is placed in
    ' DeleteQuickStop, UpdateQuickStop and UpdateQuickStopOrders match only conditions with this
    ' flag set, so it marks the condition as one the quick-stop panel manages.
    oCondition.StopAlwaysActive = True
    Dim oStop As CStopBase = Me.moOTUtility.CreateStop(Me.mcolQuickStops(sStop))
    oStop.ParameterValue(CStopBase.enuStopParameters.ePoints) = fPoints
    ' Example: a Below Price Stop with fPoints 2.5 is 2.5 in price units, while a Fixed Loss Stop
    ' with fPoints 2.5 is read as 2.5 percent.
    If StrComp(sStop, "Below Price Stop", CompareMethod.Text) = 0 OrElse StrComp(sStop, "Above Price Stop", CompareMethod.Text) = 0 OrElse StrComp(sStop, "Up Trailing Stop", CompareMethod.Text) = 0 OrElse StrComp(sStop, "Down Trailing Stop", CompareMethod.Text) = 0 Then
      'Below price stop, above price stop, up and down trailing stops use price unit
      oStop.Unit = enuPriceUnit.ePrice
    Else
      oStop.Unit = enuPriceUnit.ePercent
    End If
    oStop.EntryCalcOption = INSStops.enuEntryCalcOptions.useDefault
    oCondition.Stop = oStop


    'get all the existing (no new) order pairs
    Dim lYear As Integer = CTradePlanUtils.GetLastRec(Me.moDP)
    ' One order is made per expected leg of the step, so a step with no expected legs gets a stop
    ' condition with no orders.
    Dim arrLegs As Dictionary(Of Integer, IOrderClassInfo) = Me.moTradePlan.GetExpectedLegs(nStepIndex, moDP, lYear)
    Dim lKey As Integer = 0
    ' Legs are visited by position in the dictionary's key collection, and each is then looked up
    ' by its key.
    For lKey = 0 To arrLegs.Count - 1
      Dim lLegId As Integer = arrLegs.Keys(lKey)
      Dim oOrderClassInfo As IOrderClassInfo = arrLegs(lLegId)
      Dim oOrder As ITradePlanOrder = New CTradePlanOrder
      oOrder.OrderType = IOrder.enuOrderType.relative
      oOrder.OrderTIF = IOrder.enuTimeInForce.GoodTillCancel
      oOrder.OrderRoute = Me.moOrderSupport.DefaultRoute
      oOrder.LegID = oOrderClassInfo.LegID
      oOrder.OrderClass = oOrderClassInfo.OrderClass
      If oOrder.OrderClass = IOrder.enuOrderClass.OptionEntry OrElse oOrder.OrderClass = IOrder.enuOrderClass.OptionExit Then
        'TTP-4818
        oOrder.OptionContract = oOrderClassInfo.OptionContract
        Dim bOptionITM As Boolean
        Dim nOptionExpiration As Integer
        Dim nOptionOffsetAmount As Integer
        Dim bUseWeeklyOptions As Boolean
        ' Option settings are copied only when the lookup returns True. Otherwise the order keeps
        ' its default option fields, with only the contract set.
        If VTUtility100.modOptionsUtils.GetGenericTradePlanSettings(oOrder.OptionContract, Me.moDP, CTradePlanUtils.GetLastRec(Me.moDP), bOptionITM, nOptionExpiration, nOptionOffsetAmount, bUseWeeklyOptions) Then
          oOrder.OptionITM = bOptionITM
          oOrder.OptionRoll = 0
          oOrder.OptionExpiration = nOptionExpiration
          oOrder.OptionOffsetAmount = nOptionOffsetAmount
          oOrder.UseWeeklyOptions = bUseWeeklyOptions
        End If
      End If

      ' The action follows the leg's direction while the quantity is its absolute percentage.
      ' Example: a short leg with QuantityPercent -50 gives a Sell order for 50.
      If oOrderClassInfo.IsLong Then
        oOrder.OrderAction = IOrder.enuOrderAction.Buy
      Else
        oOrder.OrderAction = IOrder.enuOrderAction.Sell
      End If
      oOrder.QuantityPercent = Math.Abs(oOrderClassInfo.QuantityPercent)
      oCondition.Orders.Add(oOrder)
    Next lKey


    oStep.Conditions.Add(oCondition)

    ' Positions are recomputed after the condition is added, so the UI calls below see the new
    ' stop.
    Me.maoPositions = CTradePlanUtils.GetPositionInfo(moTradePlan, Me.moDP).ToArray()

    'notify UI - needed when called by something other than the UI
    If bNotifyUI Then
      ' The new condition is the last one in the step, hence Count - 1 as its index.
      Me.ctlNextConditions.AddCondition(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, oStep.Conditions.Count - 1)
      Me.AdjustLayout()
      With moDP
        Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
      End With
    End If
  End Sub

  ''' <summary>
  ''' Removes every always-active stop condition in the selected step whose name matches sStop, and
  ''' does nothing when none match. Matches are collected first and deleted afterwards, so removal
  ''' does not disturb the index loop.
  ''' </summary>
  Private Sub DeleteQuickStop(ByVal sStop As String, ByVal bNotifyUI As Boolean)
    Dim colConditions As List(Of ITradeCondition) = New List(Of ITradeCondition)
    Dim nStepIndex As Integer = Me.ctlNextConditions.Step
    Dim oStep As ITradeStep = Me.moTradePlan.Steps.Item(nStepIndex)
    Dim nConditionIndex As Integer
    Dim oCondition As ITradeCondition
    For nConditionIndex = 0 To oStep.Conditions.Count - 1
      oCondition = oStep.Conditions.Item(nConditionIndex)
      If oCondition.ConditionType = ITradeCondition.enuConditionType.Stop AndAlso Not oCondition.Stop Is Nothing Then
        If oCondition.StopAlwaysActive Then
          If StrComp(oCondition.StopInfo.sName, sStop, CompareMethod.Text) = 0 Then
            colConditions.Add(oCondition)
          End If
        End If
      End If
    Next nConditionIndex

    Dim oConditionToDelete As ITradeCondition
    If bNotifyUI Then
      For Each oConditionToDelete In colConditions
        ' The index is looked up through IndexOf at each call rather than kept from the scan, so
        ' it reflects the step's list at that moment. Deletion goes through the same handler the
        ' conditions control raises, with -1 as the order index.
        Me.ctlTradeConditions_OnDeleteCondition(Me.ctlNextConditions, New ctlTradeConditions.CEventArgs(Me.ctlNextConditions.Step, oStep.Conditions.IndexOf(oConditionToDelete), -1, False))
      Next
      Me.AdjustLayout()
      With moDP
        Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
      End With
    Else
      For Each oConditionToDelete In colConditions
        ' Without UI notification the conditions are removed from the step directly, with no
        ' layout or chart refresh.
        oStep.Conditions.Remove(oConditionToDelete)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Sets the points parameter on the first always-active stop in the selected step whose name
  ''' matches sStop, then refreshes that row and the chart. If nothing matches, the call does
  ''' nothing, not even a refresh. Unlike AddQuickStop, this leaves the unit unchanged.
  ''' </summary>
  Private Sub UpdateQuickStop(ByVal sStop As String, ByVal fPoints As Single)
    'find it and update its parameters
    Dim nStepIndex As Integer = Me.ctlNextConditions.Step
    Dim oStep As ITradeStep = Me.moTradePlan.Steps.Item(nStepIndex)
    Dim nConditionIndex As Integer
    Dim oCondition As ITradeCondition
    For nConditionIndex = 0 To oStep.Conditions.Count - 1
      oCondition = oStep.Conditions.Item(nConditionIndex)
      If oCondition.ConditionType = ITradeCondition.enuConditionType.Stop AndAlso Not oCondition.Stop Is Nothing Then
        If oCondition.StopAlwaysActive Then
          If StrComp(oCondition.StopInfo.sName, sStop, CompareMethod.Text) = 0 Then
            Dim oStop As CStopBase = oCondition.Stop
            oStop.ParameterValue(CStopBase.enuStopParameters.ePoints) = fPoints
            oCondition.Stop = oStop
            Me.ctlNextConditions.UpdateCondition(Me.moTradePlan, Me.maoPositions, Me.moDP, Me.moIndicatorLib, nConditionIndex)
            With moDP
              Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
            End With
            ' Exits after the first match, so a second stop with the same name keeps its old
            ' points.
            Exit Sub
          End If
        End If
      End If
    Next nConditionIndex
  End Sub

  ''' <summary>
  ''' Rebuilds the orders of the first matching always-active stop from the step's current expected
  ''' legs, with the same per-leg rules as AddQuickStop, so the stop follows legs added or removed
  ''' since it was created. It refreshes neither the conditions control nor the chart.
  ''' </summary>
  Private Sub UpdateQuickStopOrders(ByVal sStop As String)
    'find the stop and replace the orders
    Dim nStepIndex As Integer = Me.ctlNextConditions.Step
    Dim oStep As ITradeStep = Me.moTradePlan.Steps.Item(nStepIndex)
    Dim nConditionIndex As Integer
    Dim oCondition As ITradeCondition
    For nConditionIndex = 0 To oStep.Conditions.Count - 1
      oCondition = oStep.Conditions.Item(nConditionIndex)
      If oCondition.ConditionType = ITradeCondition.enuConditionType.Stop AndAlso Not oCondition.Stop Is Nothing Then
        If oCondition.StopAlwaysActive Then
          If StrComp(oCondition.StopInfo.sName, sStop, CompareMethod.Text) = 0 Then
            'get all the existing (no new) order pairs
            oCondition.Orders.Clear()
            Dim lYear As Integer = CTradePlanUtils.GetLastRec(Me.moDP)
            Dim arrLegs As Dictionary(Of Integer, IOrderClassInfo) = Me.moTradePlan.GetExpectedLegs(nStepIndex, moDP, lYear)
            Dim lKey As Integer = 0
            For lKey = 0 To arrLegs.Count - 1
              Dim lLegId As Integer = arrLegs.Keys(lKey)
              Dim oOrderClassInfo As IOrderClassInfo = arrLegs(lLegId)
              Dim oOrder As ITradePlanOrder = New CTradePlanOrder
              oOrder.OrderType = IOrder.enuOrderType.relative
              oOrder.OrderTIF = IOrder.enuTimeInForce.GoodTillCancel
              oOrder.OrderRoute = Me.moOrderSupport.DefaultRoute
              oOrder.LegID = oOrderClassInfo.LegID
              oOrder.OrderClass = oOrderClassInfo.OrderClass
              If oOrder.OrderClass = IOrder.enuOrderClass.OptionEntry OrElse oOrder.OrderClass = IOrder.enuOrderClass.OptionExit Then
                'TTP-4818
                oOrder.OptionContract = oOrderClassInfo.OptionContract
                Dim bOptionITM As Boolean
                Dim nOptionExpiration As Integer
                Dim nOptionOffsetAmount As Integer
                Dim bUseWeeklyOptions As Boolean
                If VTUtility100.modOptionsUtils.GetGenericTradePlanSettings(oOrder.OptionContract, Me.moDP, CTradePlanUtils.GetLastRec(Me.moDP), bOptionITM, nOptionExpiration, nOptionOffsetAmount, bUseWeeklyOptions) Then
                  oOrder.OptionITM = bOptionITM
                  oOrder.OptionRoll = 0
                  oOrder.OptionExpiration = nOptionExpiration
                  oOrder.OptionOffsetAmount = nOptionOffsetAmount
                  oOrder.UseWeeklyOptions = bUseWeeklyOptions
                End If
              End If

              If oOrderClassInfo.IsLong Then
                oOrder.OrderAction = IOrder.enuOrderAction.Buy
              Else
                oOrder.OrderAction = IOrder.enuOrderAction.Sell
              End If
              oOrder.QuantityPercent = Math.Abs(oOrderClassInfo.QuantityPercent)
              oCondition.Orders.Add(oOrder)
            Next lKey

            Exit Sub
          End If
        End If
      End If
    Next nConditionIndex
  End Sub

  ''' <summary>
  ''' Refreshes every condition and order row of the current step in ctlCurrentConditions. Order
  ''' rows are mirrored into ctlTradeOrders when that control shows the same step and condition. The
  ''' next step is then either redrawn in full when bReDisplayNext is True or updated in place row
  ''' by row.
  ''' </summary>
  Private Sub UpdateTradeConditions(ByVal bReDisplayNext As Boolean)
    Dim nConditionIndex As Integer
    Dim nOrderIndex As Integer
    Dim oCondition As ITradeCondition
    Dim oStep As ITradeStep = Me.moTradePlan.Steps.Item(Me.ctlCurrentConditions.Step)
    For nConditionIndex = 0 To oStep.Conditions.Count - 1
      oCondition = oStep.Conditions.Item(nConditionIndex)
      Me.ctlCurrentConditions.UpdateCondition(Me.moTradePlan, Me.maoPositions, Me.moDP, Me.moIndicatorLib, nConditionIndex)
      For nOrderIndex = 0 To oCondition.Orders.Count - 1
        Me.ctlCurrentConditions.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nConditionIndex, nOrderIndex)
        ' Only orders of the condition currently shown in ctlTradeOrders are pushed to it.
        If Me.ctlTradeOrders.Step = Me.ctlCurrentConditions.Step AndAlso Me.ctlTradeOrders.Condition = nConditionIndex Then
          Me.ctlTradeOrders.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nOrderIndex)
        End If
      Next nOrderIndex
    Next nConditionIndex

    If bReDisplayNext Then
      Me.ctlNextConditions.DisplayConditions(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, Me.ctlNextConditions.Step)
    Else
      oStep = Me.moTradePlan.Steps.Item(Me.ctlNextConditions.Step)
      For nConditionIndex = 0 To oStep.Conditions.Count - 1
        oCondition = oStep.Conditions.Item(nConditionIndex)
        Me.ctlNextConditions.UpdateCondition(Me.moTradePlan, Me.maoPositions, Me.moDP, Me.moIndicatorLib, nConditionIndex)
        For nOrderIndex = 0 To oCondition.Orders.Count - 1
          Me.ctlNextConditions.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nConditionIndex, nOrderIndex)
          If Me.ctlTradeOrders.Step = Me.ctlNextConditions.Step AndAlso Me.ctlTradeOrders.Condition = nConditionIndex Then
            Me.ctlTradeOrders.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nOrderIndex)
          End If
        Next nOrderIndex
      Next nConditionIndex
    End If
  End Sub

#Region " Layout "

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  ''' Adjust the layout of the UI according to the number of positions (rows) 
  ''' </summary>
  ''' -----------------------------------------------------------------------------
  Private Sub AdjustLayout()
    ' Panels stack top to bottom, each Top being the previous panel's Top plus its Height and both
    ' margins. Example: positions at Top 10 with Height 100, bottom margin 3 and a condition top
    ' margin of 3 put fraCondition at 116. With no positions, fraCondition takes the positions'
    ' Top and the positions control is hidden.
    If Me.ctlTradePositions.NumPositions > 0 Then
      Me.fraCondition.Top = Me.ctlTradePositions.Top + Me.ctlTradePositions.Height + Me.ctlTradePositions.Margin.Bottom + Me.fraCondition.Margin.Top
    Else
      Me.fraCondition.Top = Me.ctlTradePositions.Top
    End If
    Me.ctlTradePositions.Visible = (Me.ctlTradePositions.NumPositions > 0)

    Me.ctlTradeOrders.Top = Me.fraCondition.Top + Me.fraCondition.Height + Me.fraCondition.Margin.Bottom + Me.ctlTradeOrders.Margin.Top
    Me.ctlOrderQuick.Top = Me.ctlTradeOrders.Top + Me.ctlTradeOrders.Height + Me.ctlTradeOrders.Margin.Bottom + Me.ctlOrderQuick.Margin.Top

    Me.fraQuickStops.Top = Me.ctlOrderQuick.Top + Me.ctlOrderQuick.Height + Me.ctlOrderQuick.Margin.Bottom + Me.fraQuickStops.Margin.Top
    ' The underlyer frame is positioned even when hidden, so its Top is already right when it
    ' becomes visible.
    Me.fraQuickStopsUnderlyer.Top = Me.fraQuickStops.Top + Me.fraQuickStops.Height + Me.fraQuickStops.Margin.Bottom + Me.fraQuickStopsUnderlyer.Margin.Top
    ' When the quick-stop frame is disabled, which InitQuickStops pairs with hiding it, the expand
    ' button sits directly under ctlOrderQuick and skips both quick-stop frames.
    If Me.fraQuickStops.Enabled Then
      Me.cmdExpandCollapse.Top = Me.fraQuickStops.Top + Me.fraQuickStops.Height + Me.fraQuickStops.Margin.Bottom + Me.fraQuickStopsUnderlyer.Margin.Top + Me.fraQuickStopsUnderlyer.Height + Me.fraQuickStopsUnderlyer.Margin.Bottom + Me.cmdExpandCollapse.Margin.Top
    Else
      Me.cmdExpandCollapse.Top = Me.ctlOrderQuick.Top + Me.ctlOrderQuick.Height + Me.ctlOrderQuick.Margin.Bottom + Me.cmdExpandCollapse.Margin.Top
    End If

    Me.ctlCurrentConditions.Top = Me.cmdExpandCollapse.Top + Me.cmdExpandCollapse.Height + Me.cmdExpandCollapse.Margin.Bottom + Me.ctlCurrentConditions.Margin.Top
    Me.ctlNextConditions.Top = Me.ctlCurrentConditions.Top + Me.ctlCurrentConditions.Height + Me.ctlCurrentConditions.Margin.Bottom + Me.ctlNextConditions.Margin.Top
    ' Height is set from ActualHeight so the next-conditions list is sized to its content.
    Me.ctlNextConditions.Height = Me.ctlNextConditions.ActualHeight

    Me.ctlCurrentConditions.Visible = Me.mbIsExpanded
    Me.ctlNextConditions.Visible = Me.mbIsExpanded
    Dim bIsOptionEntry As Boolean = Me.OptionEntry()
    ' Price and trailing quick stops are kept only when step 0 has option orders. Otherwise each
    ' checked one is cleared and its handler is called directly with Nothing arguments, so those
    ' handlers must not rely on sender or e.
    If Not bIsOptionEntry Then
      If Me.chkQuickFixedBelowPrice.Checked Then
        Me.chkQuickFixedBelowPrice.Checked = False
        Me.chkQuickFixedBelowPrice_CheckedChanged(Nothing, Nothing)
      End If
      If Me.chkQuickFixedAbovePrice.Checked Then
        Me.chkQuickFixedAbovePrice.Checked = False
        Me.chkQuickFixedAbovePrice_CheckedChanged(Nothing, Nothing)
      End If
      If Me.chkQuickUpTrailing.Checked Then
        Me.chkQuickUpTrailing.Checked = False
        Me.chkQuickUpTrailing_CheckedChanged(Nothing, Nothing)
      End If
      If Me.chkQuickDownTrailing.Checked Then
        Me.chkQuickDownTrailing.Checked = False
        Me.chkQuickDownTrailing_CheckedChanged(Nothing, Nothing)
      End If
    End If
    Me.fraQuickStopsUnderlyer.Enabled = bIsOptionEntry

    ' Raised last so listeners see the final positions.
    RaiseEvent OnLayoutPerformed()
  End Sub

#End Region

  ''' <summary>
  ''' Handlers are detached while the stop combo and broker checkbox are set from code, so resetting
  ''' them to No Condition does not fire their change logic; Finally reattaches them. The broker
  ''' stop box needs a chosen stop and an underlyer leg (UnderlyerLegID &gt;= 0), while the edit
  ''' button needs only a chosen stop.
  ''' </summary>
  Private Sub EnableConditionEditing(ByVal bEnabled As Boolean)
    RemoveHandler Me.cmbStops.SelectedIndexChanged, AddressOf Me.cmbStops_SelectedIndexChanged
    RemoveHandler Me.chkBrokerStop.CheckedChanged, AddressOf Me.chkBrokerStop_CheckedChanged
    Try
      If Not bEnabled Then
        Me.cmbStops.SelectedValue = "No Condition"
        Me.chkBrokerStop.Checked = False
      End If
      Me.cmbStops.Enabled = bEnabled
      Me.chkBrokerStop.Enabled = bEnabled AndAlso StrComp(CType(Me.cmbStops.SelectedValue, String), "No Condition", CompareMethod.Text) <> 0 AndAlso Me.moTradePlan.UnderlyerLegID >= 0
      Me.cmdEditCondition.Enabled = bEnabled AndAlso StrComp(CType(Me.cmbStops.SelectedValue, String), "No Condition", CompareMethod.Text) <> 0
    Finally
      AddHandler Me.cmbStops.SelectedIndexChanged, AddressOf Me.cmbStops_SelectedIndexChanged
      AddHandler Me.chkBrokerStop.CheckedChanged, AddressOf Me.chkBrokerStop_CheckedChanged
    End Try
  End Sub

  ''' <summary>
  ''' Returns True when any order in any condition of step 0 is an option entry or option exit. A
  ''' missing plan, or a plan with no steps, gives False.
  ''' </summary>
  Private Function OptionEntry() As Boolean
    If Not Me.moTradePlan Is Nothing Then
      If Me.moTradePlan.Steps.Count > 0 Then 'Can only be option entry in step 0
        Dim oStep As ITradeStep = Me.moTradePlan.Steps(0)
        Dim oCondition As ITradeCondition
        For Each oCondition In oStep.Conditions
          For Each oOrder As ITradePlanOrder In oCondition.Orders
            If oOrder.OrderClass = IOrder.enuOrderClass.OptionEntry OrElse oOrder.OrderClass = IOrder.enuOrderClass.OptionExit Then
              Return True
            End If
          Next
        Next
      End If
    End If
    Return False
  End Function

#End Region

#End Region

#Region " Events "

#Region " Control Generated "

  ''' <summary>
  ''' Delegate types for the control's events. OnLayoutPerformed is raised at the end of
  ''' AdjustLayout, and the two order delegates pass the affected step index.
  ''' </summary>
  Public Delegate Sub OnCancelEventHandler()
  Public Delegate Sub OnCollapseEventHandler()
  Public Delegate Sub OnExpandEventHandler()
  Public Delegate Sub OnLayoutPerformedEventHandler()
  Public Delegate Sub OnOrderAddedEventHandler(ByVal nStep As Integer)
  Public Delegate Sub OnOrderDeletedEventHandler(ByVal nStep As Integer)
  Public Delegate Sub OnSubmitEventHandler()

#End Region

#Region " Form "

#End Region

#Region " Positions "

#End Region

#Region " Control "

#End Region

#End Region

#Region "Quick Stop Events"

#End Region

End Class
