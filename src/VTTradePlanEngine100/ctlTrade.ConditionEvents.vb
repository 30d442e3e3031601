' Keeps a trade plan and its editor in step while the user works in two condition panels: one
' shows the current step, and the other shows the step that a selected condition leads to.
' Selection, add and delete events from either panel go to shared handlers. These change the plan
' in moTradePlan and rebuild maoPositions whenever orders change. They then update the sender
' panel, the orders list, the quick order editor and the chart. Initialize must run first, because
' it stores the symbol, data source, utility and order-support references that every handler
' reads. Each handler catches an exception only when FilterNativeException accepts it, and logs
' the managed stack together with the native details.
Imports DravoNo
Imports VTUtility100
Imports EvveRen
Imports VTIndicators100
Imports VTBrokerageUI100
Imports VTProcess100

Partial Public Class ctlTrade
    Inherits ctlBase

#Region "TradeConditions Events"

    ''' <summary>
    ''' Drives all editors from a selection in either panel. The mbIgnoreEvents flag blocks reentry,
    ''' because the body itself redisplays panels and changes selections, which can raise this event
    ''' again. The flag is set for the whole body and cleared in the Finally block, even after an
    ''' exception. A cleared selection falls back to the first condition of the other panel's step,
    ''' and oArgs is rewritten in place so that every later step sees that fallback.
    ''' </summary>
    Private Sub ctlTradeConditions_OnSelectionChanged(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As ctlTradeConditions.CEventArgs) Handles ctlNextConditions.OnSelectionChanged, ctlCurrentConditions.OnSelectionChanged
        Dim sError As String = String.Empty

        Try
            Dim bEditCondition As Boolean
            Dim bEditOrder As Boolean
            Dim nStep As Integer
            Dim oStep As ITradeStep
            Dim oCondition As ITradeCondition

            If mbIgnoreEvents Then
                Exit Sub
            End If

            ' disable events
            mbIgnoreEvents = True

            Try

                ' condition -> no condition selected, order -> no order selected
                fraCondition.Tag = Nothing
                ctlOrderQuick.Tag = Nothing

                bEditCondition = False
                bEditOrder = False

                ' Example: clearing the selection in the next panel while the current panel shows
                ' step 2, whose first condition has three orders, rewrites oArgs to step 2,
                ' condition 0, order 0. If step 2 has no conditions, oArgs is left unchanged.
                If oArgs.ConditionIndex < 0 Then
                    ' no selection
                    If ctlSender Is ctlNextConditions Then
                        ' next conditions w/o selection -> use first condition of current step
                        oStep = moTradePlan.Steps(ctlCurrentConditions.Step)
                        nStep = ctlCurrentConditions.Step
                    Else
                        ' current conditions w/o selection -> use first condition of next step if there is one
                        If ctlNextConditions.Step >= 0 Then
                            oStep = moTradePlan.Steps(ctlNextConditions.Step)
                            nStep = ctlNextConditions.Step
                        Else
                            oStep = Nothing
                        End If
                    End If
                    If Not oStep Is Nothing Then
                        If oStep.Conditions.Count > 0 Then
                            oArgs.StepIndex = nStep
                            oArgs.ConditionIndex = 0
                            If oStep.Conditions(0).Orders().Count > 0 Then
                                oArgs.OrderIndex = 0
                            Else
                                oArgs.OrderIndex = -1
                            End If
                        End If
                    End If
                End If
                ' The current panel is shown inactive whenever the selection belongs to another
                ' step. For example, a selection in the next panel's step 3 while the current
                ' panel shows step 1 makes it inactive.
                ctlCurrentConditions.InactiveMode = (oArgs.StepIndex <> ctlCurrentConditions.Step)

                ' oArgs.StepIndex must be a valid step index here. oCondition stays Nothing when
                ' the condition index is out of range, including the -1 left by a fallback step
                ' with no conditions; that case takes the Else branch below.
                oStep = moTradePlan.Steps(oArgs.StepIndex)
                If oArgs.ConditionIndex >= 0 AndAlso oArgs.ConditionIndex < oStep.Conditions.Count Then
                    oCondition = oStep.Conditions(oArgs.ConditionIndex)
                End If

                ' The orders list is redrawn for the selected step and condition even when no
                ' condition is selected.
                ctlTradeOrders.DisplayOrders(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oArgs.StepIndex, oArgs.ConditionIndex)

                Dim bEditOrderQuick As Boolean

                If oCondition IsNot Nothing Then
                    Dim sStopLabel As String
                    Dim oStop As CStopInfo
                    ' Maps the condition's kind to the label of an entry in cmbStops. A stop
                    ' condition without a name, or any other kind, falls back to the No Condition
                    ' entry.
                    Select Case oCondition.VirtualType
                        Case ITradeCondition.enuVirtualType.NoCondition
                            sStopLabel = "No Condition"
                        Case ITradeCondition.enuVirtualType.StopCondition
                            If oCondition.StopInfo.sName IsNot Nothing AndAlso oCondition.StopInfo.sName.Length > 0 Then
                                sStopLabel = oCondition.StopInfo.sName
                            Else
                                sStopLabel = "No Condition"
                            End If
                        Case ITradeCondition.enuVirtualType.OmniScriptCondition
                            sStopLabel = "OmniScript"
                        Case Else
                            sStopLabel = "No Condition"
                    End Select
                    ' The tag records the step and condition the condition editor now targets,
                    ' with -1 stored as the order slot.
                    fraCondition.Tag = New CTag(oArgs.StepIndex, oArgs.ConditionIndex, -1)

                    ' The selection is moved only when the combo does not already show this label
                    ' (compared case-insensitively). Otherwise the selected stop is applied
                    ' directly through SetCondition, so the editor is refreshed in both cases.
                    If cmbStops.SelectedValue Is Nothing OrElse StrComp(CType(cmbStops.SelectedValue, String), sStopLabel, CompareMethod.Text) <> 0 Then
                        EnsureConditionSelection(sStopLabel)
                    Else
                        oStop = cmbStops.Items(cmbStops.SelectedIndex)
                        SetCondition(oStop)
                    End If

                    bEditCondition = True

                    ' A condition that has orders always gets an order selected, because an unset
                    ' order index becomes 0. bEditOrder is false when the condition has no orders
                    ' or when the index is past the end.
                    If oArgs.OrderIndex < 0 AndAlso oCondition.Orders.Count > 0 Then
                        oArgs.OrderIndex = 0
                    End If
                    bEditOrder = (oArgs.OrderIndex >= 0 AndAlso oArgs.OrderIndex < oCondition.Orders.Count)
                    bEditOrderQuick = bEditOrder

                    If bEditOrderQuick Then
                        ctlOrderQuick.SetOrder(moTradePlan, moSymbol, moDP, mnAdvisor, oArgs.StepIndex, oArgs.ConditionIndex, oArgs.OrderIndex)

                        ' ctlTradeOrders is told to select only when it shows this same step and
                        ' condition; otherwise the index would point into another condition's
                        ' orders.
                        If oArgs.StepIndex = ctlTradeOrders.Step AndAlso oArgs.ConditionIndex = ctlTradeOrders.Condition Then
                            ctlTradeOrders.SetSelection(oArgs.OrderIndex)
                        End If
                    End If

                    ' show NextStep
                    If oArgs.StepIndex = ctlCurrentConditions.Step Then
                        ' Only a selection in the current step drives the next panel. That panel
                        ' is redrawn only when it shows a step other than the condition's
                        ' NextStep; if it already shows that step, its selections are just
                        ' cleared.
                        If ctlNextConditions.Step <> oCondition.NextStep Then
                            ctlNextConditions.DisplayConditions(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oCondition.NextStep)
                        Else
                            ctlNextConditions.ResetSelections()
                        End If
                    End If

                Else
                    ' Without a condition, the next panel is redrawn for the step it already
                    ' shows, which refreshes it without changing its step.
                    ctlNextConditions.DisplayConditions(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, ctlNextConditions.Step)
                End If

                ' The editors follow the flags computed above. With no condition selected, the
                ' orders list is emptied; with no order, the quick order editor is reset to the
                ' data source's symbol.
                EnableConditionEditing(bEditCondition)


                ctlOrderQuick.Enabled = bEditOrderQuick

                If Not (bEditCondition) Then
                    ctlTradeOrders.NoOrders()
                End If
                If Not bEditOrderQuick Then
                    ctlOrderQuick.ResetDisable(moDP.Symbol, moDP.SymbolType)
                End If

                ' Quick stops and layout are refreshed after every selection, and the chart only
                ' when the control is visible.
                InitQuickStops()

                AdjustLayout()
                If Visible Then
                    With moDP
                        moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                    End With
                End If
            Finally
                mbIgnoreEvents = False
            End Try
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace() & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a No Condition, OR-type condition to the event's step, with its NextStep pointing at an
    ''' empty later step, so each added condition starts its own branch of the plan. Like every edit
    ''' handler here, it sets TradePlanBase to Custom before changing the plan.
    ''' </summary>
    Private Sub ctlTradeConditions_OnAddCondition(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As ctlTradeConditions.CEventArgs) Handles ctlNextConditions.OnAddCondition, ctlCurrentConditions.OnAddCondition
        Dim sError As String = String.Empty

        Try
            Dim oCurrStep As ITradeStep
            Dim oNextStep As ITradeStep
            Dim oCondition As ITradeCondition
            Dim nNextStep As Integer

            oCondition = New CTradeCondition
            moTradePlan.TradePlanBase = "Custom"
            oCurrStep = moTradePlan.Steps(oArgs.StepIndex)

            ' default condition is "no condition", next step is the next empty step
            ' i.e. an added condition creates a new sub-plan
            oCondition.VirtualType = ITradeCondition.enuVirtualType.NoCondition
            oCondition.ConditionType = ITradeCondition.enuConditionType.conditionOR

            ' find next empty step after current step
            For k As Integer = oArgs.StepIndex + 1 To moTradePlan.Steps.Count - 1
                ' The search starts after the event's step, so only a later step with no
                ' conditions can be chosen. Example: from step 1, with steps 2 and 3 holding
                ' conditions and step 4 empty, NextStep becomes 4.
                oNextStep = moTradePlan.Steps(k)
                If oNextStep.Conditions.Count <= 0 Then
                    nNextStep = k
                    Exit For
                End If
            Next k

            ' no empty step found -> add new step
            If nNextStep <= 0 Then
                ' nNextStep starts at 0, and any match is at least StepIndex + 1, so a value of 0
                ' or less means no empty step was found. In that case a new step is appended and
                ' its index, Count - 1, is used.
                oNextStep = New CTradeStep
                moTradePlan.Steps.Add(oNextStep)
                nNextStep = moTradePlan.Steps.Count - 1
            End If

            oCondition.NextStep = nNextStep

            ' add condition
            oCurrStep.Conditions.Add(oCondition)

            ' update UI
            If Not (oArgs.SuspendLayout) Then
                ' With SuspendLayout set, only the plan is changed and the UI is left alone.
                ' Otherwise the new condition, which is last in the step's list, is added to the
                ' sender panel and selected with no order.
                ctlSender.AddCondition(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oCurrStep.Conditions.Count - 1)
                AdjustLayout()

                ctlSender.SetSelections(oCurrStep.Conditions.Count - 1, -1)

                If Visible Then
                    With moDP
                        moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                    End With
                End If
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the event's condition from the plan and from the sender panel, then keeps the panel
    ''' selection on a valid condition and order. Removal happens before the selection is
    ''' recomputed, so the count checks below see the shortened list.
    ''' </summary>
    Private Sub ctlTradeConditions_OnDeleteCondition(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As ctlTradeConditions.CEventArgs) Handles ctlNextConditions.OnDeleteCondition, ctlCurrentConditions.OnDeleteCondition
        Dim sError As String = String.Empty

        Try
            Dim nSelectedStep As Integer
            Dim nSelectedCondition As Integer
            Dim nSelectedOrder As Integer

            moTradePlan.TradePlanBase = "Custom"

            ' The selection is read before the delete so that it can be shifted afterwards.
            ctlSender.GetSelections(nSelectedStep, nSelectedCondition, nSelectedOrder)

            Dim oCurrStep As ITradeStep
            Dim oCondition As ITradeCondition
            Dim oNextCondition As ITradeCondition

            oCurrStep = moTradePlan.Steps(oArgs.StepIndex)
            ' The removed condition is kept so that its stop can still be inspected after removal.
            oCondition = oCurrStep.Conditions(oArgs.ConditionIndex)

            oCurrStep.Conditions.RemoveAt(oArgs.ConditionIndex)
            ctlSender.DeleteCondition(moTradePlan, oArgs.ConditionIndex)

            ' Deleting at or before the selected condition moves the selection back by one and
            ' resets its order to 0. Example: deleting 1 while 3 is selected selects 2, and
            ' deleting the selected condition 0 gives -1, so nothing stays selected.
            If oArgs.ConditionIndex <= nSelectedCondition Then
                nSelectedCondition -= 1
                nSelectedOrder = 0
            End If
            If nSelectedCondition >= 0 AndAlso nSelectedCondition < oCurrStep.Conditions.Count Then
                oNextCondition = oCurrStep.Conditions(nSelectedCondition)
                ' An order index outside the surviving condition's orders becomes 0, or -1 when
                ' that condition has no orders.
                If nSelectedOrder < 0 OrElse nSelectedOrder >= oNextCondition.Orders().Count Then
                    If oNextCondition.Orders().Count > 0 Then
                        nSelectedOrder = 0
                    Else
                        nSelectedOrder = -1
                    End If
                End If
                ctlSender.SetSelections(nSelectedCondition, nSelectedOrder)
            Else
                ctlSender.SetSelections(-1, -1)
            End If

            ' Only a condition with a stop, deleted from step 1, touches the quick stops. The
            ' stop's name is compared case-insensitively against the ten quick-stop names.
            If oArgs.StepIndex = 1 AndAlso oCondition.Stop IsNot Nothing Then
                Dim sStopName As String = DirectCast(oCondition.Stop, CPlottableBase).Name
                Dim bIsQuickStop As Boolean = StrComp("Fixed Loss Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Fixed Profit Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Simple Trailing Profit Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Position Fixed Loss Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Position Fixed Profit Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Simple Position Trailing Profit Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Below Price Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Above Price Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Up Trailing Stop", sStopName, CompareMethod.Text) = 0 OrElse _
                                              StrComp("Down Trailing Stop", sStopName, CompareMethod.Text) = 0

                If bIsQuickStop Then
                    ' ALSO must update Quick Stops as these are disabled when Alert Criteria is present
                    EnableQuickStopUIEvents(False)
                    Try
                        Select Case True
                            Case StrComp("Fixed Loss Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickFixedLoss.Checked = False
                            Case StrComp("Fixed Profit Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickFixedProfit.Checked = False
                            Case StrComp("Simple Trailing Profit Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickTrailingProfit.Checked = False
                            Case StrComp("Position Fixed Loss Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickFixedLoss.Checked = False
                            Case StrComp("Position Fixed Profit Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickFixedProfit.Checked = False
                            Case StrComp("Simple Position Trailing Profit Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickTrailingProfit.Checked = False
                            Case StrComp("Below Price Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickFixedBelowPrice.Checked = False
                            Case StrComp("Above Price Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickFixedAbovePrice.Checked = False
                            Case StrComp("Up Trailing Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickUpTrailing.Checked = False
                            Case StrComp("Down Trailing Stop", sStopName, CompareMethod.Text) = 0
                                chkQuickDownTrailing.Checked = False
                        End Select
                    Finally
                        EnableQuickStopUIEvents(True)
                    End Try
                End If
            End If

            ' Layout and chart are refreshed after every delete, here without a visibility check.
            AdjustLayout()

            With moDP
                moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
            End With

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an order to the event's condition, or completes an existing placeholder order. The
    ''' order gets market-next-bar, GTC and one-point offset defaults. Legs and positions are then
    ''' recomputed before the panels are updated.
    ''' </summary>
    Private Sub ctlTradeConditions_OnAddOrder(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As ctlTradeConditions.CAddOrderEventArgs) Handles ctlNextConditions.OnAddOrder, ctlCurrentConditions.OnAddOrder
        Dim sError As String = String.Empty

        Try
            Dim oOrder As ITradePlanOrder
            Dim oStep As ITradeStep
            Dim nUnderlyerLegID As Integer
            Dim oCondition As ITradeCondition
            Dim oExpectedLegs As Dictionary(Of Integer, IOrderClassInfo)
            Dim bOptionITM As Boolean
            Dim bUseWeeklyOptions As Boolean
            Dim nOptionOffsetAmount As Integer
            Dim nOptionSeriesType As Integer
            Dim bExists As Boolean

            Dim nQuantityMultiplier As Single

            oOrder = New CTradePlanOrder
            moTradePlan.TradePlanBase = "Custom"
            moTradePlan.IdentifyLegs()
            oStep = moTradePlan.Steps(oArgs.StepIndex)
            oCondition = oStep.Conditions(oArgs.ConditionIndex)
            ' When the event carries an action and the condition holds exactly one order whose
            ' action is still the default Nothing value, that order is completed in place and no
            ' second order is appended. bExists then makes the UI code below call UpdateOrder
            ' instead of AddOrder.
            If oArgs.OrderAction <> Nothing AndAlso oCondition.Orders.Count = 1 AndAlso oCondition.Orders.Item(0).OrderAction = Nothing Then
                bExists = True
                oOrder = oCondition.Orders.Item(0)
            Else
                bExists = False
                oOrder = New CTradePlanOrder
            End If


            nUnderlyerLegID = moTradePlan.UnderlyerLegID()
            oExpectedLegs = moTradePlan.GetExpectedLegs(oArgs.StepIndex, moDP, CTradePlanUtils.GetLastRec(moDP))

            ' No option contract means a stock order. For options, GetGenericTradePlanSettings
            ' supplies the ITM, series type, offset and weekly settings, which are copied only
            ' when it returns True; OptionRoll is then reset to 0. Call or put follows the
            ' contract.
            If oArgs.OptionContract Is Nothing Then
                oOrder.OrderClass = IOrder.enuOrderClass.stock
            Else
                oOrder.OptionContract = oArgs.OptionContract
                If GetGenericTradePlanSettings(oOrder.OptionContract, moDP, CTradePlanUtils.GetLastRec(moDP), bOptionITM, nOptionSeriesType, nOptionOffsetAmount, bUseWeeklyOptions) Then
                    oOrder.OptionITM = bOptionITM
                    oOrder.OptionRoll = 0
                    oOrder.OptionExpiration = nOptionSeriesType
                    oOrder.OptionOffsetAmount = nOptionOffsetAmount
                    oOrder.UseWeeklyOptions = bUseWeeklyOptions
                End If

                If oOrder.OptionContract.Call Then
                    oOrder.OrderClass = IOrder.enuOrderClass.call
                Else
                    oOrder.OrderClass = IOrder.enuOrderClass.put
                End If
            End If

            oOrder.OrderType = IOrder.enuOrderType.MarketsNextBar
            oOrder.OrderTIF = IOrder.enuTimeInForce.GTC
            oOrder.OrderRoute = moOrderSupport.DefaultRoute
            oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.Points
            oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.Points
            oOrder.StopOffset = 1
            oOrder.LimitOffset = 1

            ' With AutoAction, CTradePlanUtils picks the action for this step and no quantity
            ' percent is set here. Otherwise the event's own action and quantity are used.
            If oArgs.AutoAction Then
                CTradePlanUtils.SetOrderAction(moTradePlan, oOrder, oArgs.StepIndex)
            Else
                oOrder.OrderAction = oArgs.OrderAction

                'set initial quantity, total quantity, and quantity percentage
                nQuantityMultiplier = oArgs.OrderQuantity
                ' Option quantities are scaled by the contract unit. Example: 2 contracts with
                ' Unit 100 give 200. On step 0 with no initial quantity yet,
                ' DetermineInitialQuantity(200) sets it; with an initial quantity of 400, the
                ' order gets a QuantityPercent of 200 / 400 * 100 = 50.
                If oOrder.OrderClass = IOrder.enuOrderClass.put OrElse oOrder.OrderClass = IOrder.enuOrderClass.call Then
                    If Not (oOrder.OptionContract Is Nothing) Then
                        nQuantityMultiplier *= oOrder.OptionContract.Unit
                    Else
                        nQuantityMultiplier *= 100
                    End If
                End If
                If oArgs.StepIndex = 0 AndAlso moTradePlan.InitialQuantity <= 0 Then
                    moTradePlan.InitialQuantity = moTradePlan.DetermineInitialQuantity(nQuantityMultiplier)
                End If
                ' A zero initial quantity skips the percent, so the division never runs with a
                ' zero divisor.
                If moTradePlan.InitialQuantity <> 0 Then
                    oOrder.QuantityPercent = nQuantityMultiplier / moTradePlan.InitialQuantity * 100
                End If

            End If

            If Not bExists Then
                oCondition.Orders().Add(oOrder)
            End If
            ' Legs are identified again and maoPositions rebuilt once the order is in the plan, so
            ' the panels below draw from current position info.
            moTradePlan.IdentifyLegs()
            maoPositions = CTradePlanUtils.GetPositionInfo(moTradePlan, moDP).ToArray()

            ' update UI
            If Not (oArgs.SuspendLayout) Then
                ' update all sub-objects
                If bExists Then
                    ' The reused placeholder sits at index Count - 1, which is 0 because the
                    ' condition held exactly one order. ctlTradeOrders is updated only when it
                    ' shows this step and condition.
                    ctlSender.UpdateOrder(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oArgs.ConditionIndex, oCondition.Orders().Count - 1)
                    If oArgs.StepIndex = ctlTradeOrders.Step AndAlso oArgs.ConditionIndex = ctlTradeOrders.Condition Then
                        ctlTradeOrders.UpdateOrder(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oCondition.Orders().Count - 1)
                    End If
                Else
                    ' A new order was appended, so its index is Count - 1 in both the sender panel
                    ' and the orders list.
                    ctlSender.AddOrder(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oArgs.ConditionIndex, oCondition.Orders().Count - 1)
                    If oArgs.StepIndex = ctlTradeOrders.Step AndAlso oArgs.ConditionIndex = ctlTradeOrders.Condition Then
                        ctlTradeOrders.AddOrder(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oCondition.Orders().Count - 1)
                    End If
                End If


                ' NOTE: do not uses seselections as we got everything here!
                ctlSender.SetSelections(oArgs.ConditionIndex, oCondition.Orders().Count - 1)

                ' The chart is refreshed only when the control is visible and layout is not
                ' suspended.
                If Visible Then
                    With moDP
                        moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                    End With
                End If
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Removes one order from the event's condition, recomputes legs and positions, and removes the
    ''' order from the sender panel. If the orders list shows the same condition, the order is
    ''' removed there too. The selection is then moved as described below.
    ''' </summary>
    Private Sub ctlTradeConditions_OnDeleteOrder(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As ctlTradeConditions.CEventArgs) Handles ctlNextConditions.OnDeleteOrder, ctlCurrentConditions.OnDeleteOrder
        Dim sError As String = String.Empty

        Try
            Dim nSelectedStep As Integer
            Dim nSelectedCondition As Integer
            Dim nSelectedOrder As Integer

            moTradePlan.TradePlanBase = "Custom"

            ctlSender.GetSelections(nSelectedStep, nSelectedCondition, nSelectedOrder)

            Dim oStep As ITradeStep
            Dim oCondition As ITradeCondition

            oStep = moTradePlan.Steps(oArgs.StepIndex)
            oCondition = oStep.Conditions(oArgs.ConditionIndex)

            ' The plan is changed first, so that IdentifyLegs and GetPositionInfo reflect the
            ' removal before either panel redraws.
            oCondition.Orders.RemoveAt(oArgs.OrderIndex)
            moTradePlan.IdentifyLegs()
            maoPositions = CTradePlanUtils.GetPositionInfo(moTradePlan, moDP).ToArray()

            ctlSender.DeleteOrder(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oArgs.ConditionIndex, oArgs.OrderIndex)
            ' note that the below will set selection on ctlTradeOrders (no event will be fired)
            If oArgs.StepIndex = ctlTradeOrders.Step AndAlso oArgs.ConditionIndex = ctlTradeOrders.Condition Then
                ctlTradeOrders.DeleteOrder(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, oArgs.OrderIndex)
            End If

            ' Deleting at or before the selected order of the selected condition moves the
            ' selection down by one. Example:
            ' deleting 0 while 2 is selected selects 1. Deleting the selected order 0 leaves no
            ' order selected.
            If oArgs.ConditionIndex = nSelectedCondition AndAlso oArgs.OrderIndex <= nSelectedOrder Then
                nSelectedOrder -= 1
            End If
            ' The selection stays on the selected condition. Its order is selected only if the
            ' shifted index still lies within that condition's orders; otherwise the condition
            ' stays selected with no order.
            If nSelectedOrder >= 0 AndAlso nSelectedOrder < oStep.Conditions(nSelectedCondition).Orders.Count Then
                ctlSender.SetSelections(nSelectedCondition, nSelectedOrder)
            Else
                ctlSender.SetSelections(nSelectedCondition, -1)
            End If

            With moDP
                moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
            End With
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sError, True)
        End Try
    End Sub

#End Region

#Region "Helper Methods"

    ''' <summary>
    ''' Stores the references every condition and order handler reads: symbol, data source, data
    ''' manager, utility, order support and its indicator library. It then builds the quick-stop
    ''' name map, loads saved quick-stop values and initializes the sub-controls. It must run before
    ''' those handlers fire. It passes False as the last LogError argument, where the handlers pass
    ''' True.
    ''' </summary>
    Public Sub Initialize(ByVal oPositionMgr As IPositionManager, ByVal oSymbol As INSSymbol, ByVal oDataManager As IDataManager, ByVal oDP As CNSDPBase, ByVal oOTUtility As IOTUtility, ByVal oOrderSupport As IOrderSupport, ByVal colStops As SortedList, ByVal oIni As CIni, ByVal nAdvisor As Integer)
        Dim sError As String = String.Empty

        Try
            Dim oGraphics As Graphics
            Dim sAccount As String = ""
            Dim nLastRec As Integer = CTradePlanUtils.GetLastRec(oDP)

            moSymbol = oSymbol
            moDP = oDP
            moDataManager = oDataManager
            moOTUtility = oOTUtility
            moOrderSupport = oOrderSupport
            moIndicatorLib = moOTUtility.IndicatorLib

            mcolStops = colStops
            mcolShownStops = New System.Collections.Generic.SortedList(Of String, CStopInfo)
            mcolQuickStops = New System.Collections.Generic.Dictionary(Of String, String)
            mnAdvisor = nAdvisor

            ' set min width
            mnMinWidth = Width + 50

            ' init quick stops list
            mcolQuickStops.Add("Fixed Loss Stop", CStr(colStops("Fixed Loss Stop")))
            ' Each quick stop maps its name to the CStr of the colStops entry with the same name.
            ' The six percent and position stops are always added. The four price-based stops are
            ' added only when the options module is authorized, which matches the underlyer frame
            ' hidden at the end.
            mcolQuickStops.Add("Fixed Profit Stop", CStr(colStops("Fixed Profit Stop")))
            mcolQuickStops.Add("Simple Trailing Profit Stop", CStr(colStops("Simple Trailing Profit Stop")))
            mcolQuickStops.Add("Position Fixed Loss Stop", CStr(colStops("Position Fixed Loss Stop")))
            mcolQuickStops.Add("Position Fixed Profit Stop", CStr(colStops("Position Fixed Profit Stop")))
            mcolQuickStops.Add("Simple Position Trailing Profit Stop", CStr(colStops("Simple Position Trailing Profit Stop")))
            If goSecurity.AuthorizedOptionsModule Then
                mcolQuickStops.Add("Below Price Stop", CStr(colStops("Below Price Stop")))
                mcolQuickStops.Add("Above Price Stop", CStr(colStops("Above Price Stop")))
                mcolQuickStops.Add("Up Trailing Stop", CStr(colStops("Up Trailing Stop")))
                mcolQuickStops.Add("Down Trailing Stop", CStr(colStops("Down Trailing Stop")))
            End If

            ' Each box reads the key "<stop name>_" plus the item constant from the quick-stops
            ' INI section, then formats the value as a price. The default is 5 for the percent
            ' stops and 0.5 points for the price stops.
            txtQuickPercentFixedLoss.Text = CUtility.FormatPrice(oIni.LoadData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Fixed Loss Stop", INI_ITEM_PERCENT), 5.0F))
            txtQuickPercentFixedProfit.Text = CUtility.FormatPrice(oIni.LoadData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Fixed Profit Stop", INI_ITEM_PERCENT), 5.0F))
            txtQuickPercentTrailingProfit.Text = CUtility.FormatPrice(oIni.LoadData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Simple Trailing Profit Stop", INI_ITEM_PERCENT), 5.0F))
            txtQuickPointsFixedAbove.Text = CUtility.FormatPrice(oIni.LoadData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Above Price Stop", INI_ITEM_POINTS), 0.5F))
            txtQuickPointsFixedBelow.Text = CUtility.FormatPrice(oIni.LoadData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Below Price Stop", INI_ITEM_POINTS), 0.5F))
            txtQuickPointsUpTrailing.Text = CUtility.FormatPrice(oIni.LoadData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Up Trailing Stop", INI_ITEM_POINTS), 0.5F))
            txtQuickPointsDownTrailing.Text = CUtility.FormatPrice(oIni.LoadData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Down Trailing Stop", INI_ITEM_POINTS), 0.5F))


            ' Accounts are loaded before cmbAccounts is read below, so the positions control gets
            ' the selected account, or an empty name when none is selected.
            InitAccounts(moOrderSupport)

            ' init condition list
            InitConditions(oIni)

            If cmbAccounts.SelectedItem IsNot Nothing Then
                sAccount = cmbAccounts.SelectedItem.ToString()
            End If

            ctlTradePositions.Initialize(oDataManager, sAccount, moDP.Periodicity, moDP.Compression)

            ctlTradeOrders.Initialize(TL("Orders"))
            ctlOrderQuick.Initialize(moOTUtility, moOrderSupport, moDP.Symbol, moDP.SymbolType, True)

            ' Each condition panel gets its own translated caption; ctlCurrentConditions and
            ' ctlNextConditions are the two event sources the handlers above serve.
            ctlCurrentConditions.Initialize(TL("Current Step - Conditions and Orders"))
            ctlNextConditions.Initialize(TL("Next Step - Conditions and Orders"))

            ' init symbol
            If goGlobals.Mode = enuMode.emGameMode Then
                ' In game mode, a fixed placeholder replaces the real symbol and name in the
                ' label.
                lblSymbol.Text = String.Format("{0} - {1}", "SYM", "Game Mode Symbol")
            Else
                lblSymbol.Text = String.Format("{0} - {1}", moSymbol.Symbol, moSymbol.Name)
            End If
            ' The label's text width is measured with a Graphics object from the label and stored
            ' in mnSymbolWidth. The Finally block disposes the Graphics even if measuring throws.
            oGraphics = lblSymbol.CreateGraphics
            Try
                mnSymbolWidth = CFormUtils.StringWidth(oGraphics, lblSymbol.Font, lblSymbol.Text)
            Finally
                oGraphics.Dispose()
            End Try

            ' initialize the button
            cmdEditCondition.BackColor = System.Drawing.SystemColors.Control

            'Build all positions
            ctlTradePositions.DisplayPositions(oPositionMgr)

            ' Without the options module, the underlyer quick-stop frame is hidden and set to zero
            ' height, so it takes no space in the layout.
            If Not (goSecurity.AuthorizedOptionsModule) Then
                fraQuickStopsUnderlyer.Visible = False
                fraQuickStopsUnderlyer.Height = 0
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sError, False)
        End Try
    End Sub

#End Region

End Class
