' Event handlers for the ctlTrade control. They cover layout on resize, account selection, submit
' and cancel relayed as events, switching broker-side stop or limit orders on a trade-plan
' condition, opening the condition editor, keystroke filtering, and quick-stop checkboxes that
' add, delete or update named stops. The condition shown in fraCondition is identified by the CTag
' in its Tag, whose StepIndex and ConditionIndex select moTradePlan.Steps(...).Conditions(...).
' After orders are edited, the conditions panel showing that step is redrawn, and then
' AdjustLayout runs. Every handler catches only exceptions that modOTError.FilterNativeException
' accepts, and logs them with the stack trace and the collected sErrorDescription.
#Region " Imports "

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTBrokerageUI100
Imports EvveRen
Imports VTIndicators100.Indicators
Imports VTProcess100.PriceData
Imports VTProcess100.PriceData.PeriodicBarData
Imports VTUtility100
Imports VTUtility100.modUtility

#End Region

Partial Public Class ctlTrade
    Inherits ctlBase

    ''' <summary>
    ''' Stacks ctlNextConditions just below ctlCurrentConditions and lines up the header row from
    ''' the right edge leftwards: submit, cancel, account combo, account label. The symbol label
    ''' takes the width that remains, and the panels stretch to full width. For example, with Width
    ''' 600 and cmdSubmit.Width 80, cmdSubmit.Left is 520; a cancel button 80 wide with margins of 3
    ''' and 3 then sits at 520 - 86 = 434.
    ''' </summary>
    Private Sub ctlTrade_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim sErrorDescription As String = String.Empty
        Dim nTop As Integer

        Try
            ' nTop is the bottom edge of the current-conditions panel plus its bottom margin, so
            ' Top 100, Height 200 and margin 3 give 303; the next panel's own top margin is added
            ' on top of that, giving 306 for a margin of 3.
            nTop = (ctlCurrentConditions.Top + ctlCurrentConditions.Height) + ctlCurrentConditions.Margin.Bottom
            ' Top is assigned only when it differs, so a resize that leaves the stacking unchanged
            ' does not move ctlNextConditions.
            If (ctlNextConditions.Top <> nTop + ctlNextConditions.Margin.Top) Then
                ctlNextConditions.Top = nTop + ctlNextConditions.Margin.Top
            End If

            ' Each control's Left is derived from the one placed just before it, so these lines
            ' must keep this right-to-left order.
            cmdSubmit.Left = (Me.Width - cmdSubmit.Width)
            cmdCancel.Left = (cmdSubmit.Left - (cmdCancel.Width + cmdCancel.Margin.Left + cmdCancel.Margin.Right))
            cmbAccounts.Left = (cmdCancel.Left - (cmbAccounts.Width + cmbAccounts.Margin.Right + cmdCancel.Margin.Left))
            lblAccount.Left = (cmbAccounts.Left - (cmbAccounts.Margin.Left + lblAccount.Width))
            ' The width is the space to the left of lblAccount less both margins; lblSymbol.Left
            ' is not read.
            lblSymbol.Width = (lblAccount.Left - (lblAccount.Margin.Left + lblSymbol.Margin.Right))

            ' These panels and the expand/collapse button all take the control's full width, so
            ' they need no horizontal positioning.
            ctlTradePositions.Width = Me.Width
            fraCondition.Width = Me.Width
            ctlTradeOrders.Width = Me.Width
            ctlOrderQuick.Width = Me.Width
            fraQuickStops.Width = Me.Width
            cmdExpandCollapse.Width = Me.Width
            ctlCurrentConditions.Width = Me.Width
            ctlNextConditions.Width = Me.Width

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' A SelectedIndex of -1 (no selection) is ignored. Otherwise the chosen account is stored on
    ''' the trade plan, the positions control is reinitialized for it, and the default broker's open
    ''' position for the chart's symbol is shown. The quick-order control is also told the new
    ''' account.
    ''' </summary>
    Private Sub cmbAccounts_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAccounts.SelectedIndexChanged

        Dim sErrorDescription As String = String.Empty

        Dim sAccount As String
        Dim oPosition As IPositionManager
        Dim oPositions As IPositions

        Try
            If (cmbAccounts.SelectedIndex >= 0) Then
                ' The list items are account names, converted with CStr.
                sAccount = CStr(cmbAccounts.Items(cmbAccounts.SelectedIndex))
                moTradePlan.AccountName = sAccount
                ' The positions control is reinitialized for the new account with the data's
                ' periodicity and compression before the position is passed to DisplayPositions.
                ctlTradePositions.Initialize(moDataManager, sAccount, moDP.Periodicity, moDP.Compression)
                oPositions = goBrokerManager.DefaultBroker.OpenPositionCollection
                ' The position is looked up by account plus the full symbol identity (symbol,
                ' country, exchange, symbol type) from moDP.
                oPosition = oPositions.Position(sAccount, moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType)
                ctlTradePositions.DisplayPositions(oPosition)
                ctlOrderQuick.UpdateAccount(sAccount)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

        Dim sErrorDescription As String = String.Empty

        Try
            ' Cancelling only raises OnCancel; whatever a listener does with it happens outside
            ' this handler.
            RaiseEvent OnCancel()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSubmit.Click

        Dim sErrorDescription As String = String.Empty

        Try
            ' Submitting only raises OnSubmit; this handler performs no validation or order
            ' placement.
            RaiseEvent OnSubmit()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Switches between a broker-managed order and the existing orders on the underlyer leg of the
    ''' selected condition. It acts only for conditions whose VirtualType is TradePlan and when
    ''' UnderlyerLegID is zero or more. Checking the box adds a broker order when no virtual
    ''' dependent exists. Clearing it resets broker-offset orders when one does exist. In any other
    ''' combination, nothing changes.
    ''' </summary>
    Private Sub chkBrokerStop_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim bHasVirtualDependent As Boolean
        Dim bIsTrailStop As Boolean
        Dim bIsLimitStop As Boolean
        Dim oOrders As Collections.Generic.List(Of ITradePlanOrder)
        Dim nO As Integer
        Dim nLegInd As Integer
        Dim oCondition As ITradeCondition
        Dim oCTag As CTag
        Dim oOrder As ITradePlanOrder
        Dim oNewOrder As ITradePlanOrder

        Try
            ' fraCondition.Tag carries the step and condition indexes of the condition currently
            ' being edited.
            oCTag = CType(fraCondition.Tag, CTag)
            oCondition = moTradePlan.Steps(oCTag.StepIndex).Conditions(oCTag.ConditionIndex)
            If (oCondition.VirtualType <> ITradeCondition.enuVirtualType.TradePlan) Then
                Exit Sub
            End If
            oOrders = oCondition.OrdersCopy
            nLegInd = moTradePlan.UnderlyerLegID
            If (nLegInd >= 0) Then
                ' StopLossType is used as a Boolean, so under VB conversion any nonzero value
                ' counts as true. This choice picks a Stop order with a broker stop offset or a
                ' Limit order with a broker limit offset.
                bIsTrailStop = oCondition.Stop.StopLossType
                bHasVirtualDependent = COrderUtils.HasVirtualDependent(oCondition, nLegInd, bIsTrailStop)
                If (chkBrokerStop.Checked = True) Then
                    If (bHasVirtualDependent = False) Then
                        ' Enumerates OrdersCopy while removing from Orders, so every order on the
                        ' underlyer leg is dropped before the single replacement is added.
                        For Each oOrder In oCondition.OrdersCopy
                            If oOrder.LegID = nLegInd Then oCondition.Orders.Remove(oOrder)
                        Next
                        oNewOrder = New CTradePlanOrder
                        oNewOrder.LegID = nLegInd
                        ' The new order's class follows the template target: ocWork when the
                        ' template targets an order, ocTradePlan otherwise. It is always
                        ' good-until-canceled on the default route.
                        If (moTradePlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.ttOrder) Then
                            oNewOrder.OrderClass = IOrder.enuOrderClass.ocWork
                        Else
                            oNewOrder.OrderClass = IOrder.enuOrderClass.ocTradePlan
                        End If
                        oNewOrder.OrderTIF = IOrder.enuTimeInForce.tifGoodUntilCanceled
                        oNewOrder.OrderRoute = moOrderSupport.DefaultRoute
                        ' The buy or sell action is set by CTradePlanUtils from the plan and step
                        ' index, not chosen here.
                        CTradePlanUtils.SetOrderAction(moTradePlan, oNewOrder, oCTag.StepIndex)
                        If (bIsTrailStop = True) Then
                            oNewOrder.OrderType = IOrder.enuOrderType.Stop
                            oNewOrder.StopOffsetUnit = IOrder.enuOffsetUnit.Broker
                        Else
                            oNewOrder.OrderType = IOrder.enuOrderType.Limit
                            oNewOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.Broker
                        End If
                        oCondition.Orders.Add(oNewOrder)
                        ' maoPositions is recomputed after the order list changes; the UpdateOrder
                        ' calls in the unchecked branch also read this shared field.
                        maoPositions = CTradePlanUtils.GetPositionInfo(moTradePlan, moDP).ToArray
                        ' Only the panel currently showing the edited step is redrawn, and its
                        ' selection is set to this condition and order index 0. If neither panel
                        ' shows the step, nothing is redrawn.
                        If (ctlCurrentConditions.Step = oCTag.StepIndex) Then
                            ctlCurrentConditions.DisplayConditions(moTradePlan, maoPositions,
                                                moSymbol, moDP, moIndicatorLib, ctlCurrentConditions.Step)
                            ctlCurrentConditions.SetSelections(oCTag.ConditionIndex, 0)
                        ElseIf (ctlNextConditions.Step = oCTag.StepIndex) Then
                            ctlNextConditions.DisplayConditions(moTradePlan, maoPositions,
                                                moSymbol, moDP, moIndicatorLib, ctlNextConditions.Step)
                            ctlNextConditions.SetSelections(oCTag.ConditionIndex, 0)
                        End If
                        ' AdjustLayout runs after the redraw, since the redisplayed conditions can
                        ' change the panel sizes.
                        AdjustLayout()
                    End If
                ElseIf (chkBrokerStop.Checked = False) Then
                    If (bHasVirtualDependent = True) Then
                        ' Visits every order of the condition by index, so nO can be handed to the
                        ' UpdateOrder and SetOrder calls below.
                        For nO = 0 To oCondition.Orders.Count - 1
                            oOrder = oCondition.Orders.Item(nO)
                            ' The broker-offset test is taken before the resets below. Those
                            ' resets set OrderType to Unknown, and after that the same test would
                            ' no longer identify the order as changed.
                            bIsLimitStop = If((COrderUtils.IsLimitOrder(oOrder.OrderType) = True AndAlso oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.[Broker]) OrElse (COrderUtils.IsStopOrder(oOrder.OrderType) AndAlso oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.Broker), 1, 0) <> 0
                            ' if we are turning off a limit, we active the change from auto to null when the limit type is broker. otherwise leave it.
                            If (COrderUtils.IsLimitOrder(oOrder.OrderType) = True AndAlso oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.Broker) Then
                                ' A broker-offset limit goes back to an unknown type and offset,
                                ' and its submitted flag, order number and token are cleared, so
                                ' it no longer refers to a placed order.
                                oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.Unknown
                                oOrder.OrderType = IOrder.enuOrderType.Unknown
                                oOrder.OrderSubmitted = False
                                oOrder.OrderNumber = ""
                                oOrder.OrderToken = ""
                            End If
                            ' if we are turning off a stop, we active the change from auto to null when the stop type is broker. otherwise leave it.
                            If (COrderUtils.IsStopOrder(oOrder.OrderType) = True AndAlso oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.Broker) Then
                                ' The same reset applies to a broker-offset stop.
                                oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.Unknown
                                oOrder.OrderType = IOrder.enuOrderType.Unknown
                                oOrder.OrderSubmitted = False
                                oOrder.OrderNumber = ""
                                oOrder.OrderToken = ""
                            End If

                            ' Only orders that were reset are refreshed. The conditions panel for
                            ' the step is updated by order index. ctlTradeOrders is updated only
                            ' when it shows this same step and condition. ctlOrderQuick is re-set
                            ' when its Order index equals nO, using its own Step and Condition.
                            If (bIsLimitStop = True) Then
                                If (oCTag.StepIndex = ctlCurrentConditions.Step) Then
                                    ctlCurrentConditions.UpdateOrder(moTradePlan, maoPositions,
                                                        moSymbol, moDP, moIndicatorLib, oCTag.ConditionIndex, nO)
                                ElseIf (oCTag.StepIndex = ctlNextConditions.Step) Then
                                    ctlNextConditions.UpdateOrder(moTradePlan, maoPositions,
                                                        moSymbol, moDP, moIndicatorLib, oCTag.ConditionIndex, nO)
                                End If
                                If (oCTag.StepIndex = ctlTradeOrders.Step AndAlso oCTag.ConditionIndex = ctlTradeOrders.Condition) Then
                                    ctlTradeOrders.UpdateOrder(moTradePlan, maoPositions, moSymbol, moDP, moIndicatorLib, nO)
                                End If
                                If (ctlOrderQuick.Order = nO) Then
                                    ctlOrderQuick.SetOrder(moTradePlan, moSymbol, moDP, mnAdvisor,
                                                            ctlOrderQuick.Step, ctlOrderQuick.Condition, ctlOrderQuick.Order)
                                End If
                            End If
                        Next
                        ' AdjustLayout runs once after every order has been processed.
                        AdjustLayout()
                    End If
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    Private Sub lblLinkVirtualsInfo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLinkVirtualsInfo.LinkClicked

        Dim sErrorDescription As String = String.Empty
        Dim sFilename As String

        Try
            ' The help page path is built from the application path plus an HTML subfolder and is
            ' handed to the shell to open.
            sFilename = AppPath() & "\HTML\" & "Virtual_Conditions.htm"
            CUtility.ShellExecute(0, Nothing, sFilename, Nothing, Nothing, 1)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    Private Sub cmbStops_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim oStopInfo As CStopInfo

        Try
            ' Both bounds are checked before the selected item is cast to CStopInfo, so an empty
            ' or cleared list does nothing.
            If (cmbStops.SelectedIndex >= 0) Then
                If (cmbStops.SelectedIndex < cmbStops.Items.Count) Then
                    oStopInfo = CType(cmbStops.Items.Item(cmbStops.SelectedIndex), CStopInfo)
                    ' SetCondition receives the chosen stop description and applies it.
                    SetCondition(oStopInfo)

                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens frmEditCondition for the condition named by fraCondition's CTag; with no tag, nothing
    ''' happens. The form is shown modelessly, owned by the parent form, and reports back through
    ''' ConditionUpdated.
    ''' </summary>
    Private Sub cmdEditCondition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditCondition.Click

        Dim sErrorDescription As String = String.Empty

        Dim oForm As frmEditCondition
        Dim oCTag As CTag
        Dim oCondition As ITradeCondition

        Try
            oCTag = CType(fraCondition.Tag, CTag)
            If (oCTag IsNot Nothing) Then
                oCondition = moTradePlan.Steps(oCTag.StepIndex).Conditions(oCTag.ConditionIndex)
                oForm = New frmEditCondition
                ' Centres the editor over the parent's client area: a parent at X 100 with client
                ' width 800 and a form 400 wide gives X = 100 + (800 - 400) / 2 = 300.
                oForm.Location = New Point(ParentForm.Location.X + CInt((ParentForm.ClientSize.Width - oForm.Width) / 2.0F), ParentForm.Location.Y + CInt((ParentForm.ClientSize.Height - oForm.Height) / 2.0F))
                oForm.Initialize(oCTag.StepIndex, oCTag.ConditionIndex, oCondition, AddressOf ConditionUpdated)
                oForm.Show(ParentForm)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    Private Sub Numeric_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtQuickPercentFixedLoss.KeyPress, txtQuickPercentFixedProfit.KeyPress, txtQuickPercentTrailingProfit.KeyPress

        Dim sErrorDescription As String = String.Empty

        Try
            ' Keys that are not digits, control characters (such as backspace) or punctuation
            ' (such as '.', ',' or '-') are swallowed. A '+' or a space is therefore blocked, but
            ' text such as "1.2.3" can still be typed; the quick-stop handlers turn such text into
            ' 0.
            If (Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso Char.IsPunctuation(e.KeyChar) = False) Then e.Handled = True

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Adds or deletes the fixed-loss quick stop as the box is checked or cleared. The stop's key
    ''' depends on OptionEntry(), so the same box maps to the position-based name for option
    ''' entries.
    ''' </summary>
    Private Sub chkQuickFixedLoss_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim sKey As String

        Try
            sKey = CStr(IIf(OptionEntry() = True, "Position Fixed Loss Stop", "Fixed Loss Stop"))
            If (chkQuickFixedLoss.Checked = True) Then
                ' Single.TryParse is used only as a test. Text that parses, such as "2.5", is
                ' converted with CSng; anything else, such as "abc" or an empty box, becomes 0.
                AddQuickStop(sKey, CSng(modUtility.TIIf(Single.TryParse(txtQuickPercentFixedLoss.Text, Nothing) = True, txtQuickPercentFixedLoss.Text, "0")), True)
            Else
                DeleteQuickStop(sKey, True)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as the fixed-loss box, using the fixed-profit key pair and
    ''' txtQuickPercentFixedProfit.
    ''' </summary>
    Private Sub chkQuickFixedProfit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim sKey As String

        Try
            sKey = CStr(IIf(OptionEntry() = True, "Position Fixed Profit Stop", "Fixed Profit Stop"))
            If (chkQuickFixedProfit.Checked = True) Then
                AddQuickStop(sKey, CSng(modUtility.TIIf(Single.TryParse(txtQuickPercentFixedProfit.Text, Nothing) = True, txtQuickPercentFixedProfit.Text, "0")), True)
            Else
                DeleteQuickStop(sKey, True)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern for the trailing-profit stop; both key names here carry the "Simple" prefix.
    ''' </summary>
    Private Sub chkQuickTrailingProfit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim sKey As String

        Try
            sKey = CStr(IIf(OptionEntry() = True, "Simple Position Trailing Profit Stop", "Simple Trailing Profit Stop"))
            If (chkQuickTrailingProfit.Checked = True) Then
                AddQuickStop(sKey, CSng(modUtility.TIIf(Single.TryParse(txtQuickPercentTrailingProfit.Text, Nothing) = True, txtQuickPercentTrailingProfit.Text, "0")), True)
            Else
                DeleteQuickStop(sKey, True)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' The point-based stops from here on use a single fixed key that does not depend on
    ''' OptionEntry(), with the value read from their own points text box.
    ''' </summary>
    Private Sub chkQuickFixedBelowPrice_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim sKey As String

        Try
            sKey = "Below Price Stop"
            If (chkQuickFixedBelowPrice.Checked = True) Then
                AddQuickStop(sKey, CSng(modUtility.TIIf(Single.TryParse(txtQuickPointsFixedBelow.Text, Nothing) = True, txtQuickPointsFixedBelow.Text, "0")), True)
            Else
                DeleteQuickStop(sKey, True)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as the below-price stop, keyed "Above Price Stop" and reading
    ''' txtQuickPointsFixedAbove.
    ''' </summary>
    Private Sub chkQuickFixedAbovePrice_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim sKey As String

        Try
            sKey = "Above Price Stop"
            If (chkQuickFixedAbovePrice.Checked = True) Then
                AddQuickStop(sKey, CSng(modUtility.TIIf(Single.TryParse(txtQuickPointsFixedAbove.Text, Nothing) = True, txtQuickPointsFixedAbove.Text, "0")), True)
            Else
                DeleteQuickStop(sKey, True)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern, keyed "Up Trailing Stop" and reading txtQuickPointsUpTrailing.
    ''' </summary>
    Private Sub chkQuickUpTrailing_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim sKey As String

        Try
            sKey = "Up Trailing Stop"
            If (chkQuickUpTrailing.Checked = True) Then
                AddQuickStop(sKey, CSng(modUtility.TIIf(Single.TryParse(txtQuickPointsUpTrailing.Text, Nothing) = True, txtQuickPointsUpTrailing.Text, "0")), True)
            Else
                DeleteQuickStop(sKey, True)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern, keyed "Down Trailing Stop" and reading txtQuickPointsDownTrailing.
    ''' </summary>
    Private Sub chkQuickDownTrailing_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim sKey As String

        Try
            sKey = "Down Trailing Stop"
            If (chkQuickDownTrailing.Checked = True) Then
                AddQuickStop(sKey, CSng(modUtility.TIIf(Single.TryParse(txtQuickPointsDownTrailing.Text, Nothing) = True, txtQuickPointsDownTrailing.Text, "0")), True)
            Else
                DeleteQuickStop(sKey, True)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub

    ''' <summary>
    ''' While chkQuickFixedLoss is checked, this recomputes the value from txtQuickPercentFixedLoss
    ''' and passes it to UpdateQuickStop. It uses the same key that chkQuickFixedLoss_CheckedChanged
    ''' uses. When the box is clear, no stop is added or updated.
    ''' </summary>
    Private Sub txtQuickPointsFixedLoss_TextChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sErrorDescription As String = String.Empty
        Dim sKey As String

        Try
            sKey = CStr(IIf(OptionEntry() = True, "Position Fixed Loss Stop", "Fixed Loss Stop"))
            If (chkQuickFixedLoss.Checked = True) Then
                UpdateQuickStop(sKey, CSng(modUtility.TIIf(Single.TryParse(txtQuickPercentFixedLoss.Text, Nothing) = True, txtQuickPercentFixedLoss.Text, "0")))
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
        End Try

    End Sub


End Class
