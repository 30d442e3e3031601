' Handles the trade panel's UI events and applies them to the trade plan in moTradePlan.
' Quick-stop text boxes push a parsed value into a named stop while that stop's check box is
' ticked. Events from the positions and orders grids become add, select or delete calls on
' whichever conditions panel (ctlCurrentConditions or ctlNextConditions) shows the step involved.
' Closing orders for positions use the opposite action and the absolute quantity. Every handler
' wraps its body in the same filtered catch, which logs the error and clears Err.
Imports DravoNo
Imports VTUtility100
Imports VTEditor100
Imports C1.Win.C1Chart3D
Imports VTReportingEngine100
Imports EvveRen
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices

Partial Public Class ctlTrade
    Inherits ctlBase

#Region " Windows Form Designer generated code "

#End Region

#Region "Private Data Members"

#End Region

 

#Region "Quick Trade Stop Updates"

    ''' <summary>
    ''' Pushes the fixed-profit value into its quick stop, but only while chkQuickFixedProfit is
    ''' ticked; unticked edits change nothing in the plan.
    ''' </summary>
    Private Sub txtQuickPointsFixedProfit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sKey As String = String.Empty
        Dim sName As String
        Try
            ' The stop name depends on OptionEntry(), so the same box feeds "Position Fixed Profit
            ' Stop" or "Fixed Profit Stop" and UpdateQuickStop must find the stop under that exact
            ' name.
            sName = IIf(OptionEntry(), "Position Fixed Profit Stop", "Fixed Profit Stop")
            If chkQuickFixedProfit.Checked = True Then
                ' The value comes from the percent box, not the points box. Text that parses as a
                ' Single is passed unchanged, otherwise "0" is passed: "12.5" stays "12.5", while
                ' "abc" or an empty box becomes "0". The literal 0 only gives TryParse a throwaway
                ' ByRef slot; just its True/False result is used.
                UpdateQuickStop(sName, TIIf(Single.TryParse(txtQuickPercentFixedProfit.Text, 0), txtQuickPercentFixedProfit.Text, "0"))
            End If


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            ' The When filter runs before the stack unwinds, so the native exception pointers are
            ' still valid when FilterNativeException reads them; sKey is then logged under the
            ' native heading. Exceptions the filter rejects are not caught here and pass to the
            ' caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the fixed-profit handler, for the simple trailing-profit stop, which is
    ''' named with or without "Position" according to OptionEntry().
    ''' </summary>
    Private Sub txtQuickPointsTrailingProfit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sKey As String = String.Empty
        Dim sName As String
        Try
            sName = IIf(OptionEntry(), "Simple Position Trailing Profit Stop", "Simple Trailing Profit Stop")
            If chkQuickTrailingProfit.Checked = True Then
                ' Reads the percent trailing box; text that does not parse as a Single is sent as
                ' "0".
                UpdateQuickStop(sName, TIIf(Single.TryParse(txtQuickPercentTrailingProfit.Text, 0), txtQuickPercentTrailingProfit.Text, "0"))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Below-price stop: the name is fixed, with no option variant, and the value comes from the
    ''' points box itself.
    ''' </summary>
    Private Sub txtQuickPointsFixedBelow_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sKey As String = String.Empty
        Try
            If chkQuickFixedBelowPrice.Checked = True Then
                ' A non-numeric entry such as "1.2.3" is sent as "0" instead of being rejected.
                UpdateQuickStop("Below Price Stop", TIIf(Single.TryParse(txtQuickPointsFixedBelow.Text, 0), txtQuickPointsFixedBelow.Text, "0"))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the below-price handler for the above-price stop.
    ''' </summary>
    Private Sub txtQuickPointsFixedAbove_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sKey As String = String.Empty
        Try
            If chkQuickFixedAbovePrice.Checked = True Then
                UpdateQuickStop("Above Price Stop", TIIf(Single.TryParse(txtQuickPointsFixedAbove.Text, 0), txtQuickPointsFixedAbove.Text, "0"))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Up-trailing stop; updates only while its check box is ticked.
    ''' </summary>
    Private Sub txtQuickPointsUpTrailing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sKey As String = String.Empty
        Try
            If chkQuickUpTrailing.Checked = True Then
                UpdateQuickStop("Up Trailing Stop", TIIf(Single.TryParse(txtQuickPointsUpTrailing.Text, 0), txtQuickPointsUpTrailing.Text, "0"))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Down-trailing stop; same guard and same "0" fallback as the other quick stops.
    ''' </summary>
    Private Sub txtQuickPointsDownTrailing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sKey As String = String.Empty
        Try
            If chkQuickDownTrailing.Checked = True Then
                UpdateQuickStop("Down Trailing Stop", TIIf(Single.TryParse(txtQuickPointsDownTrailing.Text, 0), txtQuickPointsDownTrailing.Text, "0"))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

#End Region

#Region " Private Controls "
#End Region

#Region " Windows Form Designer generated code "



#End Region


    ''' <summary>
    ''' Toggles the panel between expanded and collapsed and tells listeners which state resulted.
    ''' </summary>
    Private Sub cmdExpandCollapse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExpandCollapse.Click
        Dim sKey As String = String.Empty

        Try
            SetExpandCollapse(Not mbIsExpanded)

            ' mbIsExpanded is read after SetExpandCollapse, so the event raised follows whatever
            ' state that call left, not the state before the click.
            If mbIsExpanded = True Then
                RaiseEvent OnExpand()
            Else
                RaiseEvent OnCollapse()
            End If

            ' Layout is adjusted after the events so any listener changes are included.
            AdjustLayout()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub


    ''' <summary>
    ''' When a position is picked, either selects an existing order in the selected condition that
    ''' already trades it, or adds a closing order for it.
    ''' </summary>
    Private Sub ctlTradePositions_OnPositionSelected(ByVal oPosition As IPosition) Handles ctlTradePositions.OnPositionSelected
        Dim sKey As String = String.Empty
        Dim lLastRec As Integer
        Try

            Dim ePOCAction As IOrder.enuOrderAction
            Dim dQuantity As Single
            ' The closing order opposes the position: +3 gives Sell_ToClose for 3, and -3 gives
            ' Buy_ToClose for 3. A zero quantity falls to Buy_ToClose with quantity 0.
            If oPosition.AggregateQuantity > 0 Then
                ePOCAction = IOrder.enuOrderAction.Sell_ToClose
            Else
                ePOCAction = IOrder.enuOrderAction.Buy_ToClose
            End If
            dQuantity = Math.Abs(oPosition.AggregateQuantity)

            ' Step >= 0 means an order step is selected, so its condition's orders are searched
            ' before anything is added.
            If ctlTradeOrders.Step >= 0 Then

                Dim lOrderIndex As Integer
                Dim oTradePlanOrder As ITradePlanOrder
                Dim oOption As IOption
                Dim oTradeStep As ITradeStep = moTradePlan.Steps(ctlTradeOrders.Step)
                Dim oTradeCondition As ITradeCondition = oTradeStep.Conditions(ctlTradeOrders.Condition)
                ' Option orders resolve their contract at the last data record, so the match uses
                ' the contract the order would trade now.
                lLastRec = CTradePlanUtils.GetLastRec(moDP)
                For lOrderIndex = 0 To oTradeCondition.Orders.Count - 1
                    oTradePlanOrder = oTradeCondition.Orders(lOrderIndex)
                    ' Orders with no action are skipped. The first order that matches is selected
                    ' and the handler returns, so no duplicate closing order is added.
                    If oTradePlanOrder.OrderAction <> IOrder.enuOrderAction.None Then
                        If oTradePlanOrder.OrderClass = IOrder.enuOrderClass.Symbol Then
                            ' VB reads this as (SymbolType = Option) = False, so a symbol-class
                            ' order matches any non-option position, without comparing symbols.
                            If oPosition.SymbolType = enuSymbolType.Option = False Then
                                ctlTradeOrders.SetSelection(lOrderIndex)
                                Exit Sub
                            End If
                        ElseIf oTradePlanOrder.OrderClass = IOrder.enuOrderClass.OptionOfSpot OrElse oTradePlanOrder.OrderClass = IOrder.enuOrderClass.OptionOfConditionSpot Then
                            If oPosition.SymbolType = enuSymbolType.Option Then
                                oOption = oTradePlanOrder.GetOptionContract(moDP, lLastRec)
                                ' Option orders match only when the resolved contract's symbol
                                ' equals the position's symbol, ignoring case. An unresolved
                                ' contract (Nothing) never matches.
                                If oOption IsNot Nothing AndAlso StrComp(oOption.Symbol, oPosition.Symbol, CompareMethod.Text) = 0 Then
                                    ctlTradeOrders.SetSelection(lOrderIndex)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                Next

                ' No match was found, so a closing order is added through the panel that displays
                ' the selected step. If neither panel shows it, nothing is added.
                If ctlCurrentConditions.Step = ctlTradeOrders.Step Then
                    ctlTradeConditions_OnAddOrder(ctlCurrentConditions, New ctlTradeConditions.CAddOrderEventArgs(ctlTradeOrders.Step, ctlTradeOrders.Condition, -1, False, ePOCAction, dQuantity, oPosition.OptionContract, False))
                ElseIf ctlNextConditions.Step = ctlTradeOrders.Step Then
                    ctlTradeConditions_OnAddOrder(ctlNextConditions, New ctlTradeConditions.CAddOrderEventArgs(ctlTradeOrders.Step, ctlTradeOrders.Condition, -1, False, ePOCAction, dQuantity, oPosition.OptionContract, False))
                End If
            ElseIf ctlCurrentConditions.Step >= 0 Then
                ctlTradeConditions_OnAddCondition(ctlCurrentConditions, New ctlTradeConditions.CEventArgs(ctlCurrentConditions.Step, -1, -1, False))
                ctlTradeConditions_OnAddOrder(ctlCurrentConditions, New ctlTradeConditions.CAddOrderEventArgs(ctlTradeOrders.Step, ctlTradeOrders.Condition, -1, False, ePOCAction, dQuantity, oPosition.OptionContract, False))
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one closing order for each open position of the manager, all into a single condition,
    ''' then refreshes the display once.
    ''' </summary>
    Private Sub ctlTradePositions_OnPositionManagerSelected(ByVal oPositionManager As IPositionManager) Handles ctlTradePositions.OnPositionManagerSelected
        Dim sKey As String = String.Empty
        Dim oUI As ctlTradeConditions
        Dim lStepIndex As Integer
        Dim lConditionIndex, lPositionIndex As Integer
        Try
            Dim ePOCAction As IOrder.enuOrderAction
            Dim dQuantity As Single


            ' Indices start at -1. With no order selection, only the step is known and
            ' lConditionIndex stays -1 until a condition is created below.
            lStepIndex = -1
            lConditionIndex = -1
            If ctlTradeOrders.Step >= 0 Then
                lStepIndex = ctlTradeOrders.Step
                lConditionIndex = ctlTradeOrders.Condition
                If ctlCurrentConditions.Step = ctlTradeOrders.Step Then
                    oUI = ctlCurrentConditions
                ElseIf ctlNextConditions.Step = ctlTradeOrders.Step Then
                    oUI = ctlNextConditions
                End If
            ElseIf ctlCurrentConditions.Step >= 0 Then
                lStepIndex = ctlCurrentConditions.Step
                oUI = ctlCurrentConditions
            End If
            ' Returns when no panel shows the target step, for example when neither panel's Step
            ' equals the selected order step.
            If oUI Is Nothing Then Exit Sub
            For Each oPosition As IPosition In oPositionManager.Positions
                ' Flat positions are skipped; each other position gets the opposite action and its
                ' absolute quantity, as in the single-position handler.
                If oPosition.AggregateQuantity <> 0 Then

                    If oPosition.AggregateQuantity > 0 Then
                        ePOCAction = IOrder.enuOrderAction.Sell_ToClose
                    Else
                        ePOCAction = IOrder.enuOrderAction.Buy_ToClose
                    End If
                    dQuantity = Math.Abs(oPosition.AggregateQuantity)

                    ' Only the first open position creates a condition. Its index is taken as the
                    ' last entry of the step's Conditions, and later positions reuse it.
                    If lConditionIndex < 0 Then
                        Dim olegStep As ITradeStep = moTradePlan.Steps(lStepIndex)
                        ctlTradeConditions_OnAddCondition(oUI, New ctlTradeConditions.CEventArgs(lStepIndex, -1, -1, True))
                        lConditionIndex = olegStep.Conditions.Count - 1
                    End If
                    ' Passes True in the flag where the single-position path passes False; the
                    ' display refresh is done once after the loop.
                    ctlTradeConditions_OnAddOrder(oUI, New ctlTradeConditions.CAddOrderEventArgs(lStepIndex, lConditionIndex, -1, False, ePOCAction, dQuantity, oPosition.OptionContract, True))
                    ' Counts orders added, so the refresh below runs only if at least one position
                    ' was open.
                    lPositionIndex = lPositionIndex + 1
                End If
            Next
            If lPositionIndex > 0 Then
                oUI.DisplayConditions(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, lStepIndex)
                ' Selects the first order of the condition that received the closing orders.
                oUI.SetSelections(lConditionIndex, 0)
                With moDP
                    moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                End With
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Relays the positions grid's layout change so the whole panel re-lays out.
    ''' </summary>
    Private Sub ctlTradePositions_OnLayoutUpdate() Handles ctlTradePositions.OnLayoutUpdate
        Dim sKey As String = String.Empty
        Try
            AdjustLayout()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors an orders-grid selection into the conditions panel that shows the same step; other
    ''' steps are ignored.
    ''' </summary>
    Private Sub ctlTradeOrders_OnSelectionChanged(ByVal ctlSender As ctlTradeOrders, ByVal oArgs As ctlTradeOrders.CEventArgs) Handles ctlTradeOrders.OnSelectionChanged
        Dim sKey As String = String.Empty
        Try
            If ctlCurrentConditions.Step = oArgs.StepIndex Then
                ctlCurrentConditions.SetSelections(oArgs.ConditionIndex, oArgs.OrderIndex)
            ElseIf ctlNextConditions.Step = oArgs.StepIndex Then
                ctlNextConditions.SetSelections(oArgs.ConditionIndex, oArgs.OrderIndex)
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Adds a blank order (action None, no option contract) where the orders grid asked for one.
    ''' </summary>
    Private Sub ctlTradeOrders_OnAddOrder(ByVal ctlSender As ctlTradeOrders, ByVal oArgs As ctlTradeOrders.CEventArgs) Handles ctlTradeOrders.OnAddOrder
        Dim sKey As String = String.Empty
        Dim dQuantity As Single
        Try
            ' The plan's initial quantity is used only while the plan has no legs. Once any leg
            ' exists, new orders start at 0.
            If moTradePlan.LegCount = 0 Then dQuantity = moTradePlan.InitialQuantity Else dQuantity = 0
            ' A valid condition index routes straight to the panel that shows that step.
            If oArgs.ConditionIndex >= 0 Then
                If ctlCurrentConditions.Step = oArgs.StepIndex Then
                    ctlTradeConditions_OnAddOrder(ctlCurrentConditions, New ctlTradeConditions.CAddOrderEventArgs(oArgs.StepIndex, oArgs.ConditionIndex, oArgs.OrderIndex, False, IOrder.enuOrderAction.None, dQuantity, Nothing, False))
                ElseIf ctlNextConditions.Step = oArgs.StepIndex Then
                    ctlTradeConditions_OnAddOrder(ctlNextConditions, New ctlTradeConditions.CAddOrderEventArgs(oArgs.StepIndex, oArgs.ConditionIndex, oArgs.OrderIndex, False, IOrder.enuOrderAction.None, dQuantity, Nothing, False))
                End If
            ElseIf ctlCurrentConditions.Step >= 0 Then
                ' Without a condition, one is created in the current step first, as in the
                ' position-selected handler.
                ctlTradeConditions_OnAddCondition(ctlCurrentConditions, New ctlTradeConditions.CEventArgs(ctlCurrentConditions.Step, -1, -1, False))
                ctlTradeConditions_OnAddOrder(ctlCurrentConditions, New ctlTradeConditions.CAddOrderEventArgs(ctlTradeOrders.Step, ctlTradeOrders.Condition, -1, False, IOrder.enuOrderAction.None, dQuantity, Nothing, False))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Routes the delete to the panel that shows the step; a step shown in neither panel is
    ''' ignored.
    ''' </summary>
    Private Sub ctlTradeOrders_OnDeleteOrder(ByVal ctlSender As ctlTradeOrders, ByVal oArgs As ctlTradeOrders.CEventArgs) Handles ctlTradeOrders.OnDeleteOrder
        Dim sKey As String = String.Empty
        Try
            If ctlCurrentConditions.Step = oArgs.StepIndex Then
                ctlTradeConditions_OnDeleteOrder(ctlCurrentConditions, New ctlTradeConditions.CEventArgs(oArgs.StepIndex, oArgs.ConditionIndex, oArgs.OrderIndex, False))
            ElseIf ctlNextConditions.Step = oArgs.StepIndex Then
                ctlTradeConditions_OnDeleteOrder(ctlNextConditions, New ctlTradeConditions.CEventArgs(oArgs.StepIndex, oArgs.ConditionIndex, oArgs.OrderIndex, False))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds state after the quick-order panel changes an order: positions, stop captions, quick
    ''' stops, conditions, layout and chart.
    ''' </summary>
    Private Sub ctlOrderQuick_OnOrderUpdated(ByVal ctlSender As ctlOrderQuick, ByVal oArgs As ctlOrderQuick.CEventArgs) Handles ctlOrderQuick.OnOrderUpdated
        Dim sKey As String = String.Empty
        Dim bReloadConditions As Boolean
        Try
            ' Positions are recomputed first, because the stop handlers and the display below read
            ' maoPositions.
            maoPositions = CTradePlanUtils.GetPositionInfo(moTradePlan, moDP).ToArray

            ' Captions switch to "Position …" while the plan has option orders, matching the stop
            ' names the check-box handlers choose.
            Dim bHasOptionOrders As Boolean = moTradePlan.HasOptionOrders
            If bHasOptionOrders = True Then
                chkQuickFixedLoss.Text = "Position Fixed Loss"
                chkQuickFixedProfit.Text = "Position Fixed Profit"
                chkQuickTrailingProfit.Text = "Position Trailing Profit"
            Else
                chkQuickFixedLoss.Text = "Fixed Loss"
                chkQuickFixedProfit.Text = "Fixed Profit"
                chkQuickTrailingProfit.Text = "Trailing Profit"
            End If

            ' Quick stops are rebuilt only when the order update is in step 0.
            If oArgs.StepIndex = 0 Then
                If chkQuickFixedLoss.Checked Then
                    ' Both name variants are deleted, because the stop may have been created under
                    ' the other name before option orders appeared or went away. The option
                    ' variant is deleted only when the options module is authorized.
                    DeleteQuickStop("Fixed Loss Stop", False)
                    If goSecurity.AuthorizedOptionsModule Then
                        DeleteQuickStop("Position Fixed Loss Stop", False)
                    End If
                    ' Setting Checked to True when it is already True raises no CheckedChanged
                    ' event, so the handler is called directly to recreate the stop under the
                    ' current name.
                    chkQuickFixedLoss.Checked = True
                    chkQuickFixedLoss_CheckedChanged(Nothing, Nothing)
                End If
                If chkQuickFixedProfit.Checked Then
                    DeleteQuickStop("Fixed Profit Stop", False)
                    If goSecurity.AuthorizedOptionsModule Then
                        DeleteQuickStop("Position Fixed Profit Stop", False)
                    End If
                    chkQuickFixedProfit.Checked = True
                    chkQuickFixedProfit_CheckedChanged(Nothing, Nothing)
                End If
                If chkQuickTrailingProfit.Checked Then
                    DeleteQuickStop("Simple Trailing Profit Stop", False)
                    If goSecurity.AuthorizedOptionsModule Then
                        DeleteQuickStop("Simple Position Trailing Profit Stop", False)
                    End If
                    chkQuickTrailingProfit.Checked = True
                    chkQuickTrailingProfit_CheckedChanged(Nothing, Nothing)
                End If

                ' Price and trailing stops keep their names, so their orders are updated in place
                ' instead of being deleted and recreated.
                If chkQuickFixedBelowPrice.Checked Then
                    UpdateQuickStopOrders("Below Price Stop")
                End If
                If chkQuickFixedAbovePrice.Checked Then
                    UpdateQuickStopOrders("Above Price Stop")
                End If
                If chkQuickUpTrailing.Checked Then
                    UpdateQuickStopOrders("Up Trailing Stop")
                End If
                If chkQuickDownTrailing.Checked Then
                    UpdateQuickStopOrders("Down Trailing Stop")
                End If

                ' Conditions are reloaded only if some quick stop is ticked and the next panel
                ' shows step 1. For any other step this stays False.
                bReloadConditions = (chkQuickFixedLoss.Checked OrElse chkQuickFixedProfit.Checked OrElse chkQuickTrailingProfit.Checked OrElse chkQuickFixedBelowPrice.Checked OrElse chkQuickFixedAbovePrice.Checked OrElse _
                chkQuickUpTrailing.Checked OrElse chkQuickDownTrailing.Checked) AndAlso ctlNextConditions.Step = 1
            End If
            ' This line can only keep or clear Enabled: the broker stop is disabled when there is
            ' no underlyer leg (ID < 0) and is never re-enabled here.
            chkBrokerStop.Enabled = chkBrokerStop.Enabled AndAlso moTradePlan.UnderlyerLegID >= 0
            UpdateTradeConditions(bReloadConditions)

            AdjustLayout()
            ' The chart is refreshed only while the control is visible.
            If Me.Visible = True Then
                With moDP
                    moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                End With
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sKey)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sKey, True)
            Err.Clear()
        End Try
    End Sub

End Class
