' A WinForms user control edits one order of a trade plan: action, quantity percent, security
' class, order type, time in force, option settings, and stop and limit offsets. A host calls
' Initialize once to bind the plan, the order-support provider and the order's index. SetValues
' then loads an ITradePlanOrder into the controls, and GetValues writes the controls back into it,
' ending with SetValues so the UI follows the new state. Combo positions map to provider lists and
' to mlistOrderClasses, so each pair must be rebuilt together. Events report edits, deletes and
' level-box clicks by order index.
Imports DravoNo
Imports EvveRen
Imports EvveRen.COrderUtils
Imports VTUtility100.modUtility

''' <summary>
''' Combo positions carry meaning here, because GetValues turns SelectedIndex values directly into
''' list entries or enum values. Any change to how a combo is filled must keep that mapping.
''' </summary>
Public Class ctlOrder
    Inherits DravoNo.ctlBase

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Class Constants and Variables "

    ''' <summary>
    ''' Layout in pixels. Each optional row (option, stop, limit) is ROW_HEIGHT tall. LABEL_TOP and
    ''' CONTROL_TOP are the tops of labels and inputs in the first optional row, and they shift down
    ''' by ROW_HEIGHT for each optional row shown above.
    ''' </summary>
    Private Const ROW_HEIGHT = 48
    Private Const LABEL_TOP = 52
    Private Const CONTROL_TOP = 72

    ''' <summary>
    ''' Set by Initialize and read by SetValues, GetValues, the advanced button and the limit row
    ''' setup, so Initialize must run before any of them.
    ''' </summary>
    Private moTradePlan As DravoNo.ITradePlan
    Private moOrderSupport As DravoNo.IOrderSupport
    ''' <summary>
    ''' Sent with every raised event so a listener can tell which order's control raised it.
    ''' </summary>
    Private mnOrderIndex As Integer
    Private mdCurrentClose As Double
    ''' <summary>
    ''' When a strategy-finder delegate is supplied, SetValues and the row setup methods disable the
    ''' order fields. Only the level boxes stay editable.
    ''' </summary>
    Private mdelAddParam As DravoNo.CStrategyBlockBase.DelegateAddStrategyFinderParameter

    ''' <summary>
    ''' Entries behind cmbOrderClasses, in the same order. Plain classes come first from
    ''' InitOrderData, then leg entries from UpdateLegs, and combo index i always refers to entry i.
    ''' </summary>
    Private mlistOrderClasses As New List(Of DravoNo.IOrderClassInfo)

    ''' <summary>
    ''' True while code fills controls. The change handlers return early on it, so programmatic
    ''' selections raise no OrderDataChanged.
    ''' </summary>
    Private mbInit As Boolean
    ''' <summary>
    ''' Set by SetValues when the order has been submitted or filled, and used to disable editing.
    ''' </summary>
    Private mbLocked As Boolean
    ''' <summary>
    ''' When True, Initialize gives both level boxes a hand cursor.
    ''' </summary>
    Private mbStrategyWizard As Boolean

    ''' <summary>
    ''' Advanced settings edited only through the advanced dialog. SetValues loads them from the
    ''' order, and GetValues writes them back to it.
    ''' </summary>
    Private msOrderRoute As String
    Private mbAllOrNone As Boolean
    Private mbTimeTrigger As Boolean
    Private mdTriggerTime As Date

    ''' <summary>
    ''' Row visibility flags. SetOptionParams, SetStopParams and SetLimitParams set them, and later
    ''' layout steps and CalcHeightNeeded read them.
    ''' </summary>
    Private mbPutCallVisible As Boolean
    Private mbLimitVisible As Boolean
    Private mbStopVisible As Boolean


#End Region

#Region " Class Events "

    ''' <summary>
    ''' Each event carries mnOrderIndex. The control raises them but never changes the plan itself
    ''' in response.
    ''' </summary>
    Friend Event OrderDataChanged(ByVal nOrderIndex As Integer)
    Friend Event DeleteOrder(ByVal nOrderIndex As Integer)
    Friend Event AddStrategyWizardParam(ByVal nOrderIndex As Integer, ByVal sName As String)

#End Region

#Region " Form and Control Events "

    ''' <summary>
    ''' Base-class hook that sets captions and tool tips through modLocalize.TL so the text follows
    ''' the user's language.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        ' Translate all of the visible text to the user's locale
        lblOrderAction.Text = modLocalize.TL("Order Action:")
        lblQuantity.Text = modLocalize.TL("Amt (%):")
        lblSecurityType.Text = modLocalize.TL("Security:")
        lblOptionRoll.Text = modLocalize.TL("Roll:")
        lblOptionExpiration.Text = modLocalize.TL("Exp:")
        lblOptionITM.Text = modLocalize.TL("ITM\OTM:")
        lblOrderType.Text = modLocalize.TL("Order Type:")
        lblStopLevel.Text = modLocalize.TL("Level:")
        lblStopUnits.Text = modLocalize.TL("Stop Units:")
        lblStopOffset.Text = modLocalize.TL("Stop Offset")
        lblOrderTIF.Text = modLocalize.TL("Time in Force:")
        lblLimitLevel.Text = modLocalize.TL("Level:")
        lblLimitUnits.Text = modLocalize.TL("Limit Units:")
        lblLimitOffset.Text = modLocalize.TL("Limit Offset:")
        lblStopATRPeriods.Text = modLocalize.TL("ATR Periods:")
        lblStopTimeLimit.Text = modLocalize.TL("Periods in Force:")
        chkUseWeeklyOptions.Text = modLocalize.TL("Use Weekly Options")
        cmdAdvanced.Text = modLocalize.TL("Advanced")
        cmdDelete.Text = modLocalize.TL("Delete")

        ttMain.SetToolTip(cmbOrderActions, modLocalize.TL("The action of the order."))
        ttMain.SetToolTip(txtQuantity, modLocalize.TL("The percentage of total quantity to trade in this order."))
        ttMain.SetToolTip(cmbOrderClasses, modLocalize.TL("The security class for this order."))
        ttMain.SetToolTip(txtLimitLevel, modLocalize.TL("The limit level number."))
        ttMain.SetToolTip(txtStopLevel, modLocalize.TL("The stop level number."))
        ttMain.SetToolTip(cmbOrderTIFs, modLocalize.TL("Available order time in force values."))
        ttMain.SetToolTip(txtStopATRPeriods, modLocalize.TL("The number of periods to use for any ATR based order levels."))
        ttMain.SetToolTip(txtStopTimeLimit, modLocalize.TL("The number of periods the order should remain active for."))
        ttMain.SetToolTip(txtLimitATRPeriods, modLocalize.TL("The number of periods to use for any ATR based order levels."))
        ttMain.SetToolTip(txtLimitTimeLimit, modLocalize.TL("The number of periods the order should remain active for."))
        ttMain.SetToolTip(chkUseWeeklyOptions, modLocalize.TL("Consider weekly options when finding contract."))
    End Sub

    ''' <summary>
    ''' Opens the advanced dialog with the routes and stop support allowed for the type currently
    ''' selected in the combo. On OK it stores the route, all-or-none and time-trigger choices in
    ''' fields. Those choices reach the order only when GetValues runs.
    ''' </summary>
    Private Sub cmdOrderAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Const sPROCEDURE As String = "cmdOrderAdvanced_Click()"
        Dim sStack As String

        Try
            Dim dlg As frmOrderAdvanced

            dlg = New frmOrderAdvanced

            ' With no order types loaded there is no position to look up in the type list, so the
            ' dialog is discarded unshown.
            If cmbOrderTypes.Items.Count <= 0 Then
                dlg.Dispose()
                Exit Sub
            End If

            ' The symbol type follows the class chosen in the combo, not the stored order.
            ' Single-leg orders and pre-orders use the plan's symbol type, and every other class
            ' uses options.
            Dim eClass As IOrder.enuOrderClass = GetSelectedClass()
            Dim eSymbolType As DravoNo.enuSymbolType
            If eClass = DravoNo.IOrder.enuOrderClass.SingleLegOrder OrElse eClass = DravoNo.IOrder.enuOrderClass.PreOrder Then
                eSymbolType = moTradePlan.SymbolType
            Else
                eSymbolType = DravoNo.enuSymbolType.Option
            End If

            ' The combo index equals the list index because PopulateOrderTypes filled the combo
            ' from the same GetOrderTypes list.
            Dim aeTypeList() As IOrder.enuOrderType
            moOrderSupport.GetOrderTypes(eSymbolType, aeTypeList)
            Dim eType As IOrder.enuOrderType = aeTypeList(cmbOrderTypes.SelectedIndex)

            Dim aeActionList() As IOrder.enuOrderAction
            Dim asRouteList() As String
            Dim aeTIFList() As IOrder.enuTimeInForce
            Dim bStopSupported As Boolean

            moOrderSupport.GetOrderTypeSupport(eSymbolType, eType, aeActionList, asRouteList, aeTIFList, bStopSupported)

            ' The current field values seed the dialog so it opens on the previous choice.
            dlg.Initialize(asRouteList, moOrderSupport.AllorNone, bStopSupported, msOrderRoute, mbAllOrNone, mbTimeTrigger, mdTriggerTime)

            Dim eResult As DialogResult = dlg.ShowDialog()

            ' Cancelling leaves the fields unchanged and raises nothing.
            If eResult = Windows.Forms.DialogResult.OK Then
                dlg.GetValues(msOrderRoute, mbAllOrNone, mbTimeTrigger, mdTriggerTime)

                RaiseEvent OrderDataChanged(mnOrderIndex)
            End If
            dlg.Dispose()
        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Asks the listener to remove this order. The control does not remove itself or touch the
    ''' plan.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Const sPROCEDURE As String = "cmdDelete_Click()"
        Dim sStack As String

        ' Delete the current leg condition
        Try

            RaiseEvent DeleteOrder(mnOrderIndex)

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all numeric text boxes. It only filters typed characters, so pasted text is
    ''' checked later by OrderData_Validating.
    ''' </summary>
    Private Sub OrderData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStopLevel.KeyPress, txtLimitLevel.KeyPress, txtQuantity.KeyPress, txtOptionRoll.KeyPress, txtLimitATRPeriods.KeyPress, txtStopATRPeriods.KeyPress, txtStopTimeLimit.KeyPress, txtLimitTimeLimit.KeyPress
        Const sPROCEDURE As String = "OrderData_KeyPress()"
        Dim sStack As String

        Try

            Dim txt As TextBox = DirectCast(sender, TextBox)

            ' Accept only numeric chars
            If (Asc(e.KeyChar) < 45 Or Asc(e.KeyChar) > 57) AndAlso (Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 46 And Asc(e.KeyChar) <> 44) Then
                ' Codes 45 to 57 pass: in ASCII that is the minus sign, period, slash and the
                ' digits. Backspace (8), period (46) and comma (44) also pass. Any other key is
                ' marked handled and never reaches the box.
                e.Handled = True
            End If

            txt.Focus()

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
            Err.Clear()
        End Try
    End Sub

    Private Sub OrderData_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStopLevel.Validating, txtLimitLevel.Validating, txtQuantity.Validating, txtOptionRoll.Validating, txtLimitATRPeriods.Validating, txtStopATRPeriods.Validating, txtStopTimeLimit.Validating, txtLimitTimeLimit.Validating
        Const sPROCEDURE As String = "OrderData_Validating()"
        Dim sStack As String

        Try

            Dim txt As TextBox = DirectCast(sender, TextBox)
            ' Runs when focus leaves a numeric box. A non-numeric value cancels the focus change,
            ' and Undo restores the text from before the last edit. For example, "1.5" passes and
            ' raises OrderDataChanged, while "1.5x" or an empty box is undone.
            e.Cancel = Not IsNumeric(txt.Text)
            If e.Cancel Then
                ' Restore original value
                txt.Undo()
            Else
                ' Value changed to a valid numeric value
                RaiseEvent OrderDataChanged(mnOrderIndex)
            End If

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves every combo. Selections made while mbInit is True, during Initialize or
    ''' SetValues, are ignored, so only user choices raise OrderDataChanged.
    ''' </summary>
    Private Sub OrderParam_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrderTypes.SelectedIndexChanged, cmbOrderClasses.SelectedIndexChanged, cmbStopUnits.SelectedIndexChanged, cmbStopOffsets.SelectedIndexChanged, cmbOrderTIFs.SelectedIndexChanged, cmbLimitUnits.SelectedIndexChanged, cmbLimitOffsets.SelectedIndexChanged, cmbOrderActions.SelectedIndexChanged, cmbOptionOffset.SelectedIndexChanged, cmbOptionITM.SelectedIndexChanged, cmbOptionExpiration.SelectedIndexChanged
        Const sPROCEDURE As String = "OrderParam_SelectedIndexChanged()"
        Dim sStack As String

        Try
            If mbInit Then Exit Sub

            ' Any change in parameters is considered a change in order data
            RaiseEvent OrderDataChanged(mnOrderIndex)

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same mbInit guard as the combo handler, here for the weekly-options check box.
    ''' </summary>
    Private Sub chkUseWeeklyOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseWeeklyOptions.CheckedChanged
        Const sPROCEDURE As String = "chkUseWeeklyOptions_CheckedChanged()"
        Dim sStack As String

        Try
            If mbInit Then Exit Sub

            RaiseEvent OrderDataChanged(mnOrderIndex)

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the stop level box raises AddStrategyWizardParam with the field name "StopLevel".
    ''' The limit box handler below sends "LimitLevel".
    ''' </summary>
    Private Sub txtStopQuantity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStopLevel.Click
        Const sPROCEDURE As String = "txtStopQuantity_Click()"
        Dim sStack As String

        ' Handle order adjustment via the chart
        Try

            RaiseEvent AddStrategyWizardParam(mnOrderIndex, "StopLevel")

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
            Err.Clear()
        End Try
    End Sub

    Private Sub txtLimitQuantity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLimitLevel.Click
        Const sPROCEDURE As String = "txtLimitQuantity_Click()"
        Dim sStack As String

        ' Handle order adjustment via the chart
        Try

            RaiseEvent AddStrategyWizardParam(mnOrderIndex, "LimitLevel")

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
            Err.Clear()
        End Try
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Binds the control to a plan and an order-support provider and builds the fixed lists.
    ''' nAllowedClass is the last order class offered in the class list. mbInit is set around
    ''' InitOrderData and cleared in Finally, so change events are re-enabled even if setup throws.
    ''' </summary>
    Public Sub Initialize(ByVal oTradePlan As DravoNo.ITradePlan, ByVal oOrderSupport As DravoNo.IOrderSupport, ByVal nOrderIndex As Integer, ByVal nAllowedClass As DravoNo.IOrder.enuOrderClass, ByVal dCurrentClose As Double, ByVal delAddParam As DravoNo.CStrategyBlockBase.DelegateAddStrategyFinderParameter)
        Const sPROCEDURE As String = "Initialize()"
        Dim sStack As String

        Try

            moTradePlan = oTradePlan
            moOrderSupport = oOrderSupport
            mnOrderIndex = nOrderIndex
            mdCurrentClose = dCurrentClose
            mdelAddParam = delAddParam

            ' In strategy-wizard mode the level boxes get a hand cursor, matching their Click
            ' handlers that raise AddStrategyWizardParam.
            If mbStrategyWizard Then
                txtLimitLevel.Cursor = Cursors.Hand
                txtStopLevel.Cursor = Cursors.Hand
            End If

            ' Flag that we are initializing
            mbInit = True

            Try

                InitOrderData(nAllowedClass)

            Finally

                ' Done initializing
                mbInit = False

            End Try

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Loads an order into the controls, and the order of steps matters. The class list is rebuilt
    ''' before a class is selected, and type, action and TIF lists before their selections. Units
    ''' are reset before the stop and limit rows select the stored unit. The option row is set
    ''' before the stop row, and the stop row before the limit row, because each row's position
    ''' reads the flags set before it.
    ''' </summary>
    Public Sub SetValues(ByVal nStep As Integer, ByVal oTPOrder As DravoNo.ITradePlanOrder)
        Const sPROCEDURE As String = "SetValues()"
        Dim sStack As String

        Try

            ' Flag that we are initializing
            mbInit = True

            Try

                ' Set global UI locked flag
                mbLocked = oTPOrder.OrderSubmitted OrElse oTPOrder.OrderFilled

                ' Rebuild the leg list since it may have changed
                UpdateLegs(nStep)

                ' Determine which types of order based on the currently selected class
                Dim eSymbolType As DravoNo.enuSymbolType
                ' Same symbol-type rule as the advanced button, but taken from the order's stored
                ' class instead of the combo.
                If oTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.SingleLegOrder OrElse oTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.PreOrder Then
                    eSymbolType = moTradePlan.SymbolType
                Else
                    eSymbolType = DravoNo.enuSymbolType.Option
                End If

                ' Populate the order types
                InitOrderTypes(eSymbolType)

                ' Include the order type in case it was from a profile that has more types than the current brokerage
                InitOrderParameters(eSymbolType, oTPOrder.OrderType)

                ' Set order action
                cmbOrderActions.SelectedIndex = cmbOrderActions.Items.IndexOf(OrderActionToString(oTPOrder.OrderAction))

                ' Set the order quantity
                txtQuantity.Text = oTPOrder.QuantityPercent.ToString

                ' Set the order class
                cmbOrderClasses.SelectedIndex = GetClassIndex(oTPOrder)

                ' Set the order type
                If cmbOrderTypes.Items.IndexOf(OrderTypeToString(oTPOrder.OrderType)) >= 0 Then
                    ' A stored type missing from the current provider's list falls back to the
                    ' first listed type, and the TIF below falls back the same way.
                    cmbOrderTypes.SelectedIndex = cmbOrderTypes.Items.IndexOf(OrderTypeToString(oTPOrder.OrderType))
                Else
                    cmbOrderTypes.SelectedIndex = 0
                End If

                If cmbOrderTIFs.Items.IndexOf(OrderTIFToString(oTPOrder.OrderTIF)) >= 0 Then
                    cmbOrderTIFs.SelectedIndex = cmbOrderTIFs.Items.IndexOf(OrderTIFToString(oTPOrder.OrderTIF))
                Else
                    cmbOrderTIFs.SelectedIndex = 0
                End If

                ' Initialize order level units
                PopulateUnits(oTPOrder.OrderClass)

                ' Adjust sub-controls
                SetOptionParams(oTPOrder)
                SetStopParams(oTPOrder)
                SetLimitParams(oTPOrder)

                ' These values are kept in fields because the advanced dialog edits them, not any
                ' visible control.
                msOrderRoute = oTPOrder.OrderRoute
                mbAllOrNone = oTPOrder.AllorNone
                mbTimeTrigger = oTPOrder.TriggerAtTime
                mdTriggerTime = oTPOrder.TriggerTime

                ' Set field metadata; Lock them accordingly
                cmbOrderActions.Enabled = Not (mbLocked Or Not (mdelAddParam Is Nothing))
                txtQuantity.Enabled = Not (mbLocked Or Not (mdelAddParam Is Nothing))
                cmbOrderClasses.Enabled = Not (mbLocked Or Not (mdelAddParam Is Nothing))
                cmbOrderTypes.Enabled = Not (mbLocked Or Not (mdelAddParam Is Nothing))
                cmbOrderTIFs.Enabled = Not (mbLocked Or Not (mdelAddParam Is Nothing))
                cmdAdvanced.Enabled = Not (mbLocked Or Not (mdelAddParam Is Nothing))
                cmdDelete.Enabled = Not (mbLocked Or Not (mdelAddParam Is Nothing))

                ' The label shows the leg letter from LegIDToAlpha followed by a parenthesis.
                lblLegID.Text = modLocalize.TL("%1)", CTradePlanUtils.LegIDToAlpha(oTPOrder.LegID))

                ' Height is recalculated last, once all three visibility flags are current.
                Me.Height = CalcHeightNeeded()

            Finally

                ' Done initializing
                mbInit = False

            End Try

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the controls into oTPOrder and then reloads the UI from it. nStep and nCondition
    ''' locate the order in the plan for the first-in-leg test. CDbl, CInt and CSng rely on
    ''' OrderData_Validating having kept the boxes numeric. If a conversion throws, the error is
    ''' logged and the properties already written stay on the order.
    ''' </summary>
    Public Sub GetValues(ByVal nStep As Integer, ByVal nCondition As Integer, ByVal oTPOrder As DravoNo.ITradePlanOrder)
        Const sPROCEDURE As String = "GetValues()"
        Dim sStack As String

        Try

            Dim bFirstLeg As Boolean

            ' Determine which types of order based on the currently selected class
            Dim eSymbolType As DravoNo.enuSymbolType
            ' The symbol type comes from the order's class before that class is updated from the
            ' combo further down.
            If oTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.SingleLegOrder OrElse oTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.PreOrder Then
                eSymbolType = moTradePlan.SymbolType
            Else
                eSymbolType = DravoNo.enuSymbolType.Option
            End If

            ' Set the order levels that are dependent on the selected units
            oTPOrder.StopOffset = CDbl(txtStopLevel.Text)
            ' Units and directions are stored as combo indices. These equal the enum values
            ' because both lists are filled starting at enum value 0.
            oTPOrder.StopOffsetUnit = cmbStopUnits.SelectedIndex
            oTPOrder.StopOffsetDirection = cmbStopOffsets.SelectedIndex
            oTPOrder.LimitOffset = CDbl(txtLimitLevel.Text)
            oTPOrder.LimitOffsetUnit = cmbLimitUnits.SelectedIndex
            oTPOrder.LimitOffsetDirection = cmbLimitOffsets.SelectedIndex

            ' Get the order type
            Dim aeTypeList() As IOrder.enuOrderType
            moOrderSupport.GetOrderTypes(eSymbolType, aeTypeList)
            ' cmbOrderTypes was filled from this same list, so the combo index picks the matching
            ' type.
            Dim eType As IOrder.enuOrderType = aeTypeList(cmbOrderTypes.SelectedIndex)

            ' If this is a market change, then reset the price level unit to a supported value
            If oTPOrder.OrderType <> eType Then
                ' Only reset if the current value is invalid for the order type
                If IsLimitOrder(eType) OrElse IsStopOrder(eType) Then
                    ' Example: switching to a limit type while the limit unit is None and its
                    ' offset is 0 sets the unit to Price. A unit the user already chose, or any
                    ' non-zero offset, is kept. The check reads the unit just copied from the
                    ' combo above.
                    If IsLimitOrder(eType) Then
                        If oTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.None AndAlso oTPOrder.LimitOffset = 0 Then
                            oTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.Price
                        End If
                    End If
                    If IsStopOrder(eType) Then
                        If oTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.None AndAlso oTPOrder.StopOffset = 0 Then
                            oTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.Price
                        End If
                    End If
                End If
            End If

            oTPOrder.OrderType = eType

            ' Get the selected order action based on order type
            Dim aeActionList() As IOrder.enuOrderAction
            Dim asRouteList() As String
            Dim aeTIFList() As IOrder.enuTimeInForce
            Dim bStopSupported As Boolean

            ' Actions and TIFs are read for the newly chosen type. The action combo's index is
            ' then used as a position in that list.
            moOrderSupport.GetOrderTypeSupport(eSymbolType, oTPOrder.OrderType, aeActionList, asRouteList, aeTIFList, bStopSupported)

            oTPOrder.OrderAction = aeActionList(cmbOrderActions.SelectedIndex)

            ' Get the selected option\class properties
            Dim nLegID As Integer = GetSelectedLegID()
            If nLegID >= 0 Then

                ' Use leg option\class properties from the selected leg
                Dim oFirstOrder As ITradePlanOrder = moTradePlan.FirstOrder(nLegID)
                oTPOrder.LegID = oFirstOrder.LegID
                oTPOrder.OrderClass = oFirstOrder.OrderClass
                oTPOrder.OptionRoll = oFirstOrder.OptionRoll
                oTPOrder.OptionExpiration = oFirstOrder.OptionExpiration
                oTPOrder.OptionITM = oFirstOrder.OptionITM
                oTPOrder.OptionOffset = oFirstOrder.OptionOffset
                oTPOrder.OptionOffsetAmount = oFirstOrder.OptionOffsetAmount
                oTPOrder.UseWeeklyOptions = oFirstOrder.UseWeeklyOptions

            Else

                ' Computed before the class changes. The result decides below whether leg settings
                ' are pushed to the rest of the plan.
                bFirstLeg = moTradePlan.FirstOrderInLeg(nStep, nCondition, mnOrderIndex)
                oTPOrder.OrderClass = GetSelectedClass()

                ' Set the Option parameters.
                oTPOrder.OptionRoll = CInt(txtOptionRoll.Text)
                oTPOrder.OptionExpiration = cmbOptionExpiration.SelectedIndex
                ' Combo index 0 is ITM, as added in InitOrderData.
                oTPOrder.OptionITM = TIIf(cmbOptionITM.SelectedIndex = 0, True, False)
                ' The money-offset kind is set to None in this branch. Only the amount, which
                ' equals the "+n" combo index, comes from the UI.
                oTPOrder.OptionOffset = DravoNo.IOptionable.enuMoneyOffset.None
                oTPOrder.OptionOffsetAmount = cmbOptionOffset.SelectedIndex
                oTPOrder.UseWeeklyOptions = chkUseWeeklyOptions.Checked

                ' Changing the class or option parameters removes any existing
                ' contract since we don't know if it's valid in the new state
                oTPOrder.OptionContract = Nothing

                ' These changes should be reflected in the rest of the plan
                If oTPOrder.LegID >= 0 Then
                    ' Only the first order of a leg copies its settings through CopyLegInfo.
                    ' IdentifyLegs then runs for any order whose leg ID is 0 or more.
                    If bFirstLeg Then
                        moTradePlan.CopyLegInfo(oTPOrder)
                    End If
                    moTradePlan.IdentifyLegs()
                End If
            End If

            ' Set the TIF
            If aeTIFList.Length > cmbOrderTIFs.SelectedIndex AndAlso cmbOrderTIFs.SelectedIndex >= 0 Then
                ' The guard means an out-of-range TIF index, such as -1 with nothing selected,
                ' leaves the stored TIF unchanged.
                oTPOrder.OrderTIF = aeTIFList(cmbOrderTIFs.SelectedIndex)
            End If

            ' Set the order quantity
            oTPOrder.QuantityPercent = CSng(txtQuantity.Text)

            ' Set the ATR periods for any trailing stop/limit orders
            If IsStopOrder(oTPOrder.OrderType) OrElse IsTrailingOrder(oTPOrder.OrderType) Then
                ' ATRPeriods and TimeLimit are shared by the stop and limit rows. For a type that
                ' is both a stop and a limit, the limit boxes are read last and their values win.
                oTPOrder.ATRPeriods = CInt(txtStopATRPeriods.Text)
                oTPOrder.TimeLimit = CInt(txtStopTimeLimit.Text)
            End If
            If IsLimitOrder(oTPOrder.OrderType) Then
                oTPOrder.ATRPeriods = CInt(txtLimitATRPeriods.Text)
                oTPOrder.TimeLimit = CInt(txtLimitTimeLimit.Text)
            End If

            ' Advanced fields are written as last set by the dialog or by SetValues. The closing
            ' SetValues call then rebuilds lists, visibility and layout for the new type and
            ' class.
            oTPOrder.OrderRoute = msOrderRoute
            oTPOrder.AllorNone = mbAllOrNone
            oTPOrder.TriggerAtTime = mbTimeTrigger
            oTPOrder.TriggerTime = mdTriggerTime

            ' Update the UI so that it conforms to the current profile
            SetValues(nStep, oTPOrder)

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one base row, one row per visible optional row, and 2 pixels. Example: option, stop and
    ''' limit rows all shown give 48 + 48 + 96 + 2 = 194, and only a stop row gives 48 + 48 + 2 =
    ''' 98. If the body throws, the exception is logged and the function returns Integer's default
    ''' of 0.
    ''' </summary>
    Public Function CalcHeightNeeded() As Integer
        Const sPROCEDURE As String = "CalcHeightNeeded()"
        Dim sStack As String

        Try

            ' Always one row for the first two labels\columns
            Dim nHeight As Integer = ROW_HEIGHT

            ' One row for the option controls
            If mbPutCallVisible Then nHeight += ROW_HEIGHT

            ' One or two rows for stop and limit columns
            If mbStopVisible AndAlso mbLimitVisible Then
                nHeight += ROW_HEIGHT * 2
            ElseIf mbStopVisible OrElse mbLimitVisible Then
                nHeight += ROW_HEIGHT
            End If

            ' Add a little buffer
            Return nHeight + 2

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, (ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
            Err.Clear()
        End Try
    End Function

#End Region

#Region " Private Methods "
    
    ''' <summary>
    ''' Builds the class list and the fixed option and direction lists. Only the class list is
    ''' cleared first; the others are appended to, so this expects one call per control. The class
    ''' loop walks enum values from the start class to nAllowedClass inclusive. If nAllowedClass is
    ''' below the start, the list stays empty.
    ''' </summary>
    Private Sub InitOrderData(ByVal nAllowedClass As DravoNo.IOrder.enuOrderClass)
        Dim nIndex As Integer
        Dim nStart As DravoNo.IOrder.enuOrderClass
        Dim eUnit As DravoNo.IOrder.enuOffsetDirection

        ' Determine which classes are supported
        If moTradePlan.TemplateTarget = DravoNo.ITradePlanTemplate.enuTemplateTarget.Leg Then
            nStart = DravoNo.IOrder.enuOrderClass.PreOrder
        Else
            nStart = DravoNo.IOrder.enuOrderClass.SingleLegOrder
        End If

        ' Populate the order class list
        mlistOrderClasses.Clear()
        For eClass As DravoNo.IOrder.enuOrderClass = nStart To nAllowedClass
            Dim oInfo As IOrderClassInfo

            oInfo = New COrderClassInfo
            oInfo.IsLeg = False
            oInfo.LegID = -1
            oInfo.OrderClass = eClass

            mlistOrderClasses.Add(oInfo)
        Next eClass

        ' Populate the order class control
        PopulateOrderClasses()

        ' Adds 21 entries: "C", then "C +1" to "C +20". The index is the OptionExpiration value
        ' stored on the order.
        For nIndex = 0 To 20
            If nIndex = 0 Then
                cmbOptionExpiration.Items.Add("C")
            Else
                cmbOptionExpiration.Items.Add("C +" & nIndex)
            End If
        Next

        cmbOptionITM.Items.Add("ITM")
        cmbOptionITM.Items.Add("OTM")

        ' Adds "+0" to "+10", so each index equals OptionOffsetAmount.
        For nIndex = 0 To 10
            cmbOptionOffset.Items.Add("+" & nIndex)
        Next

        ' Set initial values
        cmbOptionITM.SelectedIndex = 0

        ' Add a limit\stop offset direction to the drop downs for the order controls
        For eUnit = 0 To DravoNo.IOrder.enuOffsetDirection.OneHundredPercent
            ' Direction entries run from enum value 0 to OneHundredPercent, so each index equals
            ' its direction value, which GetValues stores directly.
            cmbStopOffsets.Items.Add(EvveRen.COrderUtils.OffsetDirectionToString(eUnit))
            cmbLimitOffsets.Items.Add(EvveRen.COrderUtils.OffsetDirectionToString(eUnit))
        Next eUnit

        ' Adjust sub-controls
        cmbStopOffsets.SelectedIndex = 0
        cmbLimitOffsets.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Fills the type combo from the provider's list for this symbol type. GetValues and the
    ''' advanced button depend on the list and the combo sharing the same order.
    ''' </summary>
    Private Sub InitOrderTypes(ByVal nSymbolType As DravoNo.enuSymbolType)
        Dim aeTypeList() As DravoNo.IOrder.enuOrderType

        moOrderSupport.GetOrderTypes(nSymbolType, aeTypeList)
        PopulateOrderTypes(aeTypeList)
    End Sub

    ''' <summary>
    ''' Fills the action and TIF combos for one order type. A type the provider does not support is
    ''' replaced by PriceLimit, so the combos still get lists.
    ''' </summary>
    Private Sub InitOrderParameters(ByVal nSymbolType As DravoNo.enuSymbolType, ByVal nOrderType As DravoNo.IOrder.enuOrderType)
        Dim aeActionList() As DravoNo.IOrder.enuOrderAction
        Dim aeTIFList() As DravoNo.IOrder.enuTimeInForce
        Dim asRouteList() As String
        Dim bStopSupported As Boolean

        ' Get the order parameters that are supported with this symbol type and order type
        If moOrderSupport.IsOrderTypeSupported(nSymbolType, nOrderType) = False Then
            nOrderType = DravoNo.IOrder.enuOrderType.PriceLimit
        End If
        moOrderSupport.GetOrderTypeSupport(nSymbolType, nOrderType, aeActionList, asRouteList, aeTIFList, bStopSupported)

        ' Setup the order action combo
        PopulateOrderActions(aeActionList)
        PopulateOrderTIFs(aeTIFList)
    End Sub

    ''' <summary>
    ''' Rebuilds the class combo from mlistOrderClasses, one item per entry at the same index. Leg
    ''' entries show as "Leg" plus the leg letter. The earlier text is reselected if found above
    ''' index 0, otherwise index 0 is chosen. An empty list makes the index-0 assignment throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub PopulateOrderClasses()
        Const sPROCEDURE As String = "PopulateOrderClasses()"
        Dim nIndex As Integer
        Dim oInfo As IOrderClassInfo
        Dim sSelected As Object

        ' Store the selected value so we can re-select it after the list is rebuilt
        sSelected = Nothing
        If cmbOrderActions.SelectedIndex >= 0 Then
            sSelected = cmbOrderClasses.Items(cmbOrderClasses.SelectedIndex)
        End If

        ' Populate the order class drop-down
        cmbOrderClasses.Items.Clear()
        For nIndex = 0 To mlistOrderClasses.Count - 1
            oInfo = mlistOrderClasses(nIndex)
            If oInfo.IsLeg = True Then
                cmbOrderClasses.Items.Add(modLocalize.TL("Leg %1", CTradePlanUtils.LegIDToAlpha(oInfo.LegID)))
            Else
                cmbOrderClasses.Items.Add(OrderClassToString(oInfo.OrderClass))
            End If
        Next

        ' Restore the selected class if applicable
        If Not sSelected Is Nothing AndAlso cmbOrderClasses.Items.IndexOf(sSelected) > 0 Then
            cmbOrderClasses.SelectedIndex = cmbOrderClasses.Items.IndexOf(sSelected)
        Else
            cmbOrderClasses.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Reselection is by display text, so a type still offered keeps its selection after a rebuild.
    ''' Setting SelectedIndex raises SelectedIndexChanged, which the mbInit guard silences during
    ''' SetValues.
    ''' </summary>
    Private Sub PopulateOrderTypes(ByVal anOrderTypes() As DravoNo.IOrder.enuOrderType)
        Const sPROCEDURE As String = "PopulateOrderTypes()"
        Dim nIndex As Integer
        Dim oType As Object

        ' Store the selected value so we can re-select it after the list is rebuilt
        oType = Nothing
        If cmbOrderTypes.SelectedIndex >= 0 Then
            oType = cmbOrderTypes.Items(cmbOrderTypes.SelectedIndex)
        End If

        ' Populate the order types
        cmbOrderTypes.Items.Clear()
        For nIndex = 0 To anOrderTypes.Length() - 1
            cmbOrderTypes.Items.Add(EvveRen.COrderUtils.OrderTypeToString(anOrderTypes(nIndex)))
        Next nIndex

        ' Restore the selected order type if applicable
        If Not oType Is Nothing AndAlso cmbOrderTypes.Items.IndexOf(oType) > 0 Then
            cmbOrderTypes.SelectedIndex = cmbOrderTypes.Items.IndexOf(oType)
        Else
            cmbOrderTypes.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Same rebuild-and-reselect pattern as the order types, applied to actions. An empty action
    ''' list makes the index-0 assignment throw.
    ''' </summary>
    Private Sub PopulateOrderActions(ByVal anOrderActions() As DravoNo.IOrder.enuOrderAction)
        Const sPROCEDURE As String = "PopulateOrderActions()"
        Dim nIndex As Integer
        Dim oAction As Object

        ' Store the selected value so we can re-select it after the list is rebuilt
        oAction = Nothing
        If cmbOrderActions.SelectedIndex >= 0 Then
            oAction = cmbOrderActions.Items(cmbOrderActions.SelectedIndex)
        End If

        ' Populate the order action drop-down
        cmbOrderActions.Items.Clear()
        For nIndex = 0 To anOrderActions.Length() - 1
            cmbOrderActions.Items.Add(EvveRen.COrderUtils.OrderActionToString(anOrderActions(nIndex)))
        Next

        ' Restore the selected action if applicable
        If Not oAction Is Nothing AndAlso cmbOrderActions.Items.IndexOf(oAction) > 0 Then
            cmbOrderActions.SelectedIndex = cmbOrderActions.Items.IndexOf(oAction)
        Else
            cmbOrderActions.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Same rebuild-and-reselect pattern, applied to time-in-force values.
    ''' </summary>
    Private Sub PopulateOrderTIFs(ByVal anOrderTIFs() As DravoNo.IOrder.enuTimeInForce)
        Const sPROCEDURE As String = "PopulateOrderTIFs()"
        Dim nIndex As Integer
        Dim oTIF As Object

        ' Store the selected value so we can re-select it after the list is rebuilt
        oTIF = Nothing
        If cmbOrderTIFs.SelectedIndex >= 0 Then
            oTIF = cmbOrderTIFs.Items(cmbOrderTIFs.SelectedIndex)
        End If

        ' Populate the order TIF drop-down
        cmbOrderTIFs.Items.Clear()
        For nIndex = 0 To anOrderTIFs.Length() - 1
            cmbOrderTIFs.Items.Add(EvveRen.COrderUtils.OrderTIFToString(anOrderTIFs(nIndex)))
        Next

        ' Restore the selected TIF if applicable
        If Not oTIF Is Nothing AndAlso cmbOrderTIFs.Items.IndexOf(oTIF) > 0 Then
            cmbOrderTIFs.SelectedIndex = cmbOrderTIFs.Items.IndexOf(oTIF)
        Else
            cmbOrderTIFs.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Replaces the leg entries in mlistOrderClasses with the legs the plan expects at nStep, then
    ''' rebuilds the class combo. Only symbol-target plans get leg entries; for other targets the
    ''' method returns without touching the list or the combo. At step 0 the old leg entries are
    ''' removed and none are added.
    ''' </summary>
    Private Sub UpdateLegs(ByVal nStep As Integer)
        Dim oInfoList As New List(Of DravoNo.IOrderClassInfo)
        Dim oLegInfoDict As Dictionary(Of Integer, DravoNo.IOrderClassInfo)
        Dim oInfo As DravoNo.IOrderClassInfo
        Dim oNewInfo As DravoNo.IOrderClassInfo

        If moTradePlan.TemplateTarget <> ITradePlanTemplate.enuTemplateTarget.Symbol Then
            Exit Sub
        End If

        ' Remove any leg entries in the order class list since they may be invalid
        For Each oInfo In mlistOrderClasses
            If oInfo.IsLeg = True Then oInfoList.Add(oInfo)
        Next
        ' Entries are collected first and removed in a second loop because removing from a List
        ' during For Each invalidates its enumerator.
        For Each oInfo In oInfoList
            mlistOrderClasses.Remove(oInfo)
        Next

        ' If we are applying a condition, add the legs expected at this step
        If nStep > 0 Then

            ' Each expected leg becomes a new entry marked IsLeg. It copies direction, leg ID,
            ' contract, class and quantity percent.
            oLegInfoDict = moTradePlan.GetExpectedLegs(nStep, Nothing, -1)

            For Each oInfo In oLegInfoDict.Values
                oNewInfo = New COrderClassInfo
                oNewInfo.IsLeg = True
                oNewInfo.IsLong = oInfo.IsLong
                oNewInfo.LegID = oInfo.LegID
                oNewInfo.OptionContract = oInfo.OptionContract
                oNewInfo.OrderClass = oInfo.OrderClass
                oNewInfo.QuantityPercent = oInfo.QuantityPercent
                mlistOrderClasses.Add(oNewInfo)
            Next

        End If

        ' Update order class control
        PopulateOrderClasses()
    End Sub

    ''' <summary>
    ''' Runs on every SetValues and leaves both combos at index 0. SetStopParams and SetLimitParams
    ''' then select the order's stored unit by its text.
    ''' </summary>
    Private Sub PopulateUnits(ByVal nOrderClass As DravoNo.IOrder.enuOrderClass)
        Dim eMaxUnit As DravoNo.IOrder.enuOffsetUnit
        Dim eUnit As DravoNo.IOrder.enuOffsetUnit

        cmbStopUnits.Items.Clear()
        cmbLimitUnits.Items.Clear()

        ' Single-leg orders and pre-orders offer units from 0 up to Price; option classes stop
        ' at Price. The loop depends on the declared order of enuOffsetUnit, where Percent comes
        ' before Points, the condition level and Price (the units new orders are given).
        If nOrderClass = DravoNo.IOrder.enuOrderClass.SingleLegOrder OrElse nOrderClass = DravoNo.IOrder.enuOrderClass.PreOrder Then
            eMaxUnit = DravoNo.IOrder.enuOffsetUnit.Price
        Else
            eMaxUnit = DravoNo.IOrder.enuOffsetUnit.Price
        End If

        ' Add a limit\stop offset unit to the drop downs for the order controls
        For eUnit = 0 To eMaxUnit
            ' Each index equals its unit value, which GetValues stores as StopOffsetUnit and
            ' LimitOffsetUnit.
            cmbStopUnits.Items.Add(EvveRen.COrderUtils.OffsetUnitToString(eUnit))
            cmbLimitUnits.Items.Add(EvveRen.COrderUtils.OffsetUnitToString(eUnit))
        Next eUnit

        ' Adjust sub-controls
        cmbStopUnits.SelectedIndex = 0
        cmbLimitUnits.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Shows the option row only for call and put classes and loads the order's option settings
    ''' into it.
    ''' </summary>
    Private Sub SetOptionParams(ByVal oTPOrder As ITradePlanOrder)
        ' Determine if the order is an option class
        mbPutCallVisible = (oTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.CallOptionOrder _
                         OrElse oTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.PutOptionOrder)

        lblPutCall.Visible = mbPutCallVisible
        lblOptionRoll.Visible = mbPutCallVisible
        lblOptionExpiration.Visible = mbPutCallVisible
        lblOptionITM.Visible = mbPutCallVisible
        txtOptionRoll.Visible = mbPutCallVisible
        cmbOptionExpiration.Visible = mbPutCallVisible
        cmbOptionITM.Visible = mbPutCallVisible
        cmbOptionOffset.Visible = mbPutCallVisible
        chkUseWeeklyOptions.Visible = mbPutCallVisible

        ' Set the enabled state of the option controls.
        txtOptionRoll.Enabled = mbPutCallVisible AndAlso cmbOrderClasses.Enabled
        ' The other option controls copy the roll box's state. The lock rule at the end of the
        ' method replaces this pass.
        cmbOptionExpiration.Enabled = txtOptionRoll.Enabled
        cmbOptionITM.Enabled = txtOptionRoll.Enabled
        cmbOptionOffset.Enabled = txtOptionRoll.Enabled
        chkUseWeeklyOptions.Enabled = txtOptionRoll.Enabled

        ' Set the label captions
        If mbPutCallVisible Then lblPutCall.Text = TIIf(oTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.CallOptionOrder, modLocalize.TL("Call:"), modLocalize.TL("Put:"))

        ' Set the option control values.
        txtOptionRoll.Text = oTPOrder.OptionRoll.ToString
        ' OptionExpiration and OptionOffsetAmount are used directly as indices into the 21 and 11
        ' entries built in InitOrderData.
        cmbOptionExpiration.SelectedIndex = oTPOrder.OptionExpiration
        ' Index 0 (ITM) is chosen when the order is in the money or is a single-leg order;
        ' otherwise index 1 (OTM).
        cmbOptionITM.SelectedIndex = TIIf(oTPOrder.OptionITM = True OrElse oTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.SingleLegOrder, 0, 1)
        cmbOptionOffset.SelectedIndex = oTPOrder.OptionOffsetAmount

        chkUseWeeklyOptions.Checked = oTPOrder.UseWeeklyOptions

        ' If the control is locked down then don't allow any adjustments
        txtOptionRoll.Enabled = mbPutCallVisible AndAlso Not mbLocked AndAlso mdelAddParam Is Nothing
        ' Final state: the option controls are editable only when the row is shown, the order is
        ' neither submitted nor filled, and no strategy-finder delegate was given.
        cmbOptionExpiration.Enabled = txtOptionRoll.Enabled
        cmbOptionITM.Enabled = txtOptionRoll.Enabled
        cmbOptionOffset.Enabled = txtOptionRoll.Enabled
        chkUseWeeklyOptions.Enabled = txtOptionRoll.Enabled


    End Sub

    ''' <summary>
    ''' Shows, places and loads the stop row for stop and trailing types. The ATR-period and
    ''' time-limit boxes are hidden when the type is also a limit type, since the limit row then
    ''' shows its own.
    ''' </summary>
    Private Sub SetStopParams(ByVal oTPOrder As ITradePlanOrder)
        ' Determine if the order is a stop order
        mbStopVisible = IsStopOrder(oTPOrder.OrderType) OrElse IsTrailingOrder(oTPOrder.OrderType)

        lblStopOrder.Visible = mbStopVisible
        lblStopLevel.Visible = mbStopVisible
        lblStopOffset.Visible = mbStopVisible
        lblStopUnits.Visible = mbStopVisible
        txtStopLevel.Visible = mbStopVisible
        cmbStopOffsets.Visible = mbStopVisible
        cmbStopUnits.Visible = mbStopVisible

        Dim bATR As Boolean = mbStopVisible AndAlso Not IsLimitOrder(oTPOrder.OrderType)
        lblStopATRPeriods.Visible = bATR
        lblStopTimeLimit.Visible = bATR
        txtStopATRPeriods.Visible = bATR
        txtStopTimeLimit.Visible = bATR

        ' If the row is visible then adjust the placement
        If mbStopVisible = True Then
            ' The stop row sits directly below the option row when that row is shown. Example:
            ' with the option row, labels move to 52 + 48 = 100, inputs to 72 + 48 = 120, and the
            ' row caption to 122.
            Dim nRow As Integer = TIIf(mbPutCallVisible = True, 1, 0)
            Dim nControlTop As Integer = CONTROL_TOP + (ROW_HEIGHT * nRow)
            Dim nLabelTop As Integer = LABEL_TOP + (ROW_HEIGHT * nRow)
            lblStopLevel.Top = nLabelTop
            lblStopOrder.Top = nControlTop + 2
            lblStopOffset.Top = nLabelTop
            lblStopUnits.Top = nLabelTop
            lblStopATRPeriods.Top = nLabelTop
            lblStopTimeLimit.Top = nLabelTop
            txtStopLevel.Top = nControlTop
            cmbStopOffsets.Top = nControlTop
            cmbStopUnits.Top = nControlTop
            txtStopATRPeriods.Top = nControlTop
            txtStopTimeLimit.Top = nControlTop
        End If

        ' Set contorl state to match the interface locked state.
        txtStopLevel.Enabled = mbStopVisible AndAlso Not oTPOrder.OrderFilled AndAlso oTPOrder.StopOffsetUnit <> IOrder.enuOffsetUnit.Percent
        ' The level box above is disabled for Percent units. Unit and direction combos are
        ' disabled for filled orders or when a delegate exists. Direction is also disabled for
        ' None or Percent units. ATR periods are editable only for ATRMultiplier units.
        cmbStopUnits.Enabled = mbStopVisible AndAlso Not oTPOrder.OrderFilled AndAlso mdelAddParam Is Nothing
        cmbStopOffsets.Enabled = mbStopVisible AndAlso Not oTPOrder.OrderFilled AndAlso oTPOrder.StopOffsetUnit <> IOrder.enuOffsetUnit.None AndAlso oTPOrder.StopOffsetUnit <> IOrder.enuOffsetUnit.Percent AndAlso mdelAddParam Is Nothing
        txtStopATRPeriods.Enabled = mbStopVisible AndAlso Not oTPOrder.OrderFilled AndAlso mdelAddParam Is Nothing AndAlso oTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.ATRMultiplier

        ' Set the values of the stop controls.
        txtStopLevel.Text = oTPOrder.StopOffset.ToString
        ' Selection is by unit text. A unit missing from the list gives -1 and leaves the combo
        ' with no selection.
        cmbStopUnits.SelectedIndex = cmbStopUnits.Items.IndexOf(EvveRen.COrderUtils.OffsetUnitToString(oTPOrder.StopOffsetUnit))
        cmbStopOffsets.SelectedIndex = cmbStopOffsets.Items.IndexOf(EvveRen.COrderUtils.OffsetDirectionToString(oTPOrder.StopOffsetDirection))
        ' Both rows' ATR boxes show the same single ATRPeriods value.
        txtStopATRPeriods.Text = oTPOrder.ATRPeriods.ToString
        txtStopTimeLimit.Text = oTPOrder.TimeLimit.ToString

    End Sub

    ''' <summary>
    ''' Shows, places and loads the limit row for limit types.
    ''' </summary>
    Private Sub SetLimitParams(ByVal oTPOrder As ITradePlanOrder)
        ' Determine if the order is a limit order
        mbLimitVisible = IsLimitOrder(oTPOrder.OrderType)

        lblLimitOrder.Visible = mbLimitVisible
        lblLimitLevel.Visible = mbLimitVisible
        lblLimitOffset.Visible = mbLimitVisible
        lblLimitUnits.Visible = mbLimitVisible
        lblLimitATRPeriods.Visible = mbLimitVisible
        lblLimitTimeLimit.Visible = mbLimitVisible
        txtLimitLevel.Visible = mbLimitVisible
        cmbLimitOffsets.Visible = mbLimitVisible
        cmbLimitUnits.Visible = mbLimitVisible
        txtLimitATRPeriods.Visible = mbLimitVisible
        txtLimitTimeLimit.Visible = mbLimitVisible

        ' If the limit row is visible then adjust the placement
        If mbLimitVisible = True Then
            Dim nControlTop As Integer
            Dim nLabelTop As Integer
            Dim nRow As Integer

            ' The limit row goes below whichever optional rows are shown: row 0 with none, 1 with
            ' one, 2 with both. Example: with option and stop rows shown, labels move to 52 + 96 =
            ' 148 and inputs to 72 + 96 = 168.
            If mbPutCallVisible = False AndAlso mbStopVisible = False Then
                nRow = 0
            Else
                If mbPutCallVisible = True AndAlso mbStopVisible = False Then
                    nRow = 1
                Else
                    nRow = TIIf(mbPutCallVisible = True AndAlso mbStopVisible = True, 2, 1)
                End If
            End If

            nLabelTop = LABEL_TOP + (ROW_HEIGHT * nRow)
            nControlTop = CONTROL_TOP + (ROW_HEIGHT * nRow)
            lblLimitLevel.Top = nLabelTop
            lblLimitOrder.Top = nControlTop + 2
            lblLimitOffset.Top = nLabelTop
            lblLimitUnits.Top = nLabelTop
            lblLimitATRPeriods.Top = nLabelTop
            lblLimitTimeLimit.Top = nLabelTop
            txtLimitLevel.Top = nControlTop
            cmbLimitOffsets.Top = nControlTop
            cmbLimitUnits.Top = nControlTop
            txtLimitATRPeriods.Top = nControlTop
            txtLimitTimeLimit.Top = nControlTop
        End If

        ' Set contorl state to match the interface locked state.
        txtLimitLevel.Enabled = mbLimitVisible AndAlso Not oTPOrder.OrderFilled AndAlso oTPOrder.LimitOffsetUnit <> IOrder.enuOffsetUnit.Percent
        cmbLimitUnits.Enabled = mbLimitVisible AndAlso Not oTPOrder.OrderFilled AndAlso mdelAddParam Is Nothing
        cmbLimitOffsets.Enabled = mbLimitVisible AndAlso Not oTPOrder.OrderFilled AndAlso oTPOrder.LimitOffsetUnit <> IOrder.enuOffsetUnit.None AndAlso oTPOrder.LimitOffsetUnit <> IOrder.enuOffsetUnit.Percent AndAlso mdelAddParam Is Nothing
        ' ATR periods are editable for ATRMultiplier limit units, or for a TrailingPercent type
        ' whose stop unit is ATRMultiplier.
        txtLimitATRPeriods.Enabled = mbLimitVisible AndAlso Not oTPOrder.OrderFilled AndAlso (oTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.ATRMultiplier OrElse (oTPOrder.OrderType = DravoNo.IOrder.enuOrderType.TrailingPercent AndAlso oTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.ATRMultiplier)) AndAlso mdelAddParam Is Nothing
        ' The time limit is editable only when the provider reports time-trigger support for the
        ' plan's symbol type and this order type.
        txtLimitTimeLimit.Enabled = mbLimitVisible AndAlso Not oTPOrder.OrderFilled AndAlso moOrderSupport.IsTimeTriggerSupported(moTradePlan.SymbolType, oTPOrder.OrderType) AndAlso mdelAddParam Is Nothing

        ' Set the values of the limit controls.
        txtLimitLevel.Text = oTPOrder.LimitOffset.ToString
        cmbLimitUnits.SelectedIndex = cmbLimitUnits.Items.IndexOf(EvveRen.COrderUtils.OffsetUnitToString(oTPOrder.LimitOffsetUnit))
        cmbLimitOffsets.SelectedIndex = cmbLimitOffsets.Items.IndexOf(EvveRen.COrderUtils.OffsetDirectionToString(oTPOrder.LimitOffsetDirection))
        txtLimitATRPeriods.Text = oTPOrder.ATRPeriods.ToString
        txtLimitTimeLimit.Text = oTPOrder.TimeLimit.ToString
    End Sub

    ''' <summary>
    ''' Returns the selected entry's leg ID, or -1 when nothing is selected or the entry is a plain
    ''' class. GetValues treats -1 as not following a leg.
    ''' </summary>
    Private Function GetSelectedLegID() As Integer
        Dim oInfo As DravoNo.IOrderClassInfo

        ' Determine the leg ID from the combo control
        If cmbOrderClasses.SelectedIndex >= 0 Then
            oInfo = mlistOrderClasses(cmbOrderClasses.SelectedIndex)
            If oInfo.IsLeg = True Then
                Return oInfo.LegID
            End If
        End If

        Return -1
    End Function
    ''' <summary>
    ''' Falls back to SingleLegOrder when nothing is selected. The advanced button then uses the
    ''' plan's own symbol type.
    ''' </summary>
    Private Function GetSelectedClass() As DravoNo.IOrder.enuOrderClass
        Dim oInfo As DravoNo.IOrderClassInfo

        ' Determine the order class from the combo control
        If cmbOrderClasses.SelectedIndex >= 0 Then
            oInfo = mlistOrderClasses(cmbOrderClasses.SelectedIndex)
            Return oInfo.OrderClass
        End If

        Return DravoNo.IOrder.enuOrderClass.SingleLegOrder
    End Function
    ''' <summary>
    ''' Searches in two passes: first a leg entry with the order's leg ID, then the first entry with
    ''' the same class, else 0. Example: an order on leg 1 selects that leg's entry even though a
    ''' plain entry of the same class comes earlier in the list.
    ''' </summary>
    Private Function GetClassIndex(ByVal oTPOrder As DravoNo.ITradePlanOrder) As Integer
        Dim nIndex As Integer
        Dim oInfo As DravoNo.IOrderClassInfo

        'Get the index of the chosen order class
        For nIndex = 0 To mlistOrderClasses.Count - 1
            oInfo = mlistOrderClasses(nIndex)
            If oInfo.IsLeg = True AndAlso oInfo.LegID = oTPOrder.LegID Then
                Return nIndex
            End If
        Next
        For nIndex = 0 To mlistOrderClasses.Count - 1
            oInfo = mlistOrderClasses(nIndex)
            If oInfo.OrderClass = oTPOrder.OrderClass Then
                Return nIndex
            End If
        Next

        Return 0
    End Function

#End Region

End Class
