' Edits the orders and VBA rule of the selected trade plan condition, and hosts a formula builder
' dialog for that rule. Order creation and deletion share one rule for enabling the add-order
' button, and each one re-identifies the plan's legs. The formula builder is opened modally and
' seeded from moTextEditorControl. Its Apply and OK events copy the formula back into that editor;
' Apply also runs ApplyVBA, and OK and Cancel detach the handlers and close the dialog. ApplyVBA
' compiles the script for the selected step and condition before storing it, and then compiles the
' whole plan.
Imports VT2Charts = VTGraphs100
Imports Editor.Syntax.SQLDocument
Imports EdInterfaces = Editor.Interfaces
Imports Editor.Enums
Imports Editor.dialogs
Imports Editor

Partial Public Class ctlTradePlanEditor
    Inherits DravoNo.ctlBase

#Region " FormulaBuilder Handling "

    ''' <summary>
    ''' Builds an order with default settings and appends it to oCondition, passing nStep on to
    ''' CTradePlanUtils.SetOrderAction. Plans targeting pre-trade analysis get a simulation order
    ''' and all other plans get a condition order.
    ''' </summary>
    Private Sub AddOrderToCondition(ByVal oCondition As DravoNo.ITradeCondition,
                                    ByVal nStep As Integer)

        Dim aeActions() As DravoNo.IOrder.enuOrderAction
        Dim aeTIF() As DravoNo.IOrder.enuTimeInForce
        Dim asOptions() As String
        Dim bSupported As Boolean

        Dim oNewOrder As DravoNo.ITradePlanOrder

        oNewOrder = New CTradePlanOrder

        If moTradePlan.TemplateTarget = DravoNo.ITradePlanTemplate.enuTemplateTarget.enuPreTradeAnalysis Then
            oNewOrder.OrderClass = DravoNo.IOrder.enuOrderClass.enuSimulationOrder
        Else
            oNewOrder.OrderClass = DravoNo.IOrder.enuOrderClass.enuCondition
        End If

        'set some defaults for an order
        oNewOrder.ATRPeriods = EvveRen.COrderUtils.DefaultATRPeriods
        oNewOrder.OrderRoute = "Default"
        oNewOrder.OrderType = DravoNo.IOrder.enuOrderType.enuLimitOrder

        oNewOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.enuPoints
        oNewOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.enuPoints

        oNewOrder.StopOffset = 1   ' Setting the offset to zero causes the system to interpret these offsets as local values
        oNewOrder.LimitOffset = 1   ' Setting the offset to zero causes the system to interpret these offsets as local values

        ' Asks which actions and time-in-force values a single-symbol limit order supports. The
        ' first entry of each returned array becomes the order's default, so both arrays must hold
        ' at least one element.
        Call moOrderSupport.GetOrderTypeSupport(DravoNo.enuSymbolType.enuSingle, _
                                                 oNewOrder.OrderType, _
                                                 aeActions, _
                                                 asOptions, _
                                                 aeTIF, _
                                                 bSupported)


        oNewOrder.OrderAction = aeActions(0)
        oNewOrder.OrderTIF = aeTIF(0)

        'Assign the order the current leg
        moTradePlan.IdentifyLegs()
        ' Legs are re-identified before GetLegID so the order's leg is resolved against the plan's
        ' current leg layout.
        oNewOrder.LegID = moTradePlan.GetLegID(oNewOrder)

        'Set the order's TradePlanOrderAction to "null"
        Call CTradePlanUtils.SetOrderAction(moTradePlan, _
                                            oNewOrder, _
                                            nStep)

        oCondition.Orders.Add(oNewOrder)

        ' The add button is enabled only when editing is unlocked, no mdelAddParam delegate is
        ' pending, and either the plan targets manual orders or the condition holds no orders. For
        ' example, a non-manual plan whose condition now has one order disables the button.
        cmdOrderAdd.Enabled = (mbLockEditing = False) AndAlso _
                              mdelAddParam Is Nothing AndAlso _
                              Not ((moTradePlan.TemplateTarget <> DravoNo.ITradePlanTemplate.enuTemplateTarget.enuManualOrder) AndAlso _
                              (oCondition.Orders.Count <> 0))

    End Sub

    ''' <summary>
    ''' Removes the order at nOrderIndex from the currently selected condition. A negative step
    ''' index (a virtual step) or a negative condition index returns without any change, and a
    ''' condition already passed over shows a message instead.
    ''' </summary>
    Private Sub DeleteOrder(ByVal nOrderIndex As Integer)

        Dim bInPast As Boolean
        Dim nStepIndex As Integer
        Dim oTradeCondition As DravoNo.ITradeCondition
        Dim nConditionIndex As Integer
        Dim oTPOrder As DravoNo.ITradePlanOrder

        Call GetCurrentSelections(nStepIndex, _
                                  nConditionIndex, _
                                  bInPast)

        If nStepIndex < 0 Then
            'ok were looking at a Virtual Step
            Exit Sub
        End If

        If nConditionIndex < 0 Then
            Exit Sub
        End If

        If bInPast = False Then

            oTradeCondition = moTradePlan.Steps.Item(nStepIndex).Conditions.Item(nConditionIndex)

            ' A condition without orders is left untouched and no refresh happens.
            If oTradeCondition.Orders.Count > 0 Then
                oTPOrder = oTradeCondition.Orders.Item(nOrderIndex)
                oTradeCondition.Orders.Remove(oTPOrder)

                ' Uses the same rule as AddOrderToCondition, so removing the last order from a
                ' non-manual plan's condition re-enables the add button.
                cmdOrderAdd.Enabled = (mbLockEditing = False) AndAlso _
                                      mdelAddParam Is Nothing AndAlso _
                                      Not ((moTradePlan.TemplateTarget <> DravoNo.ITradePlanTemplate.enuTemplateTarget.enuManualOrder) AndAlso _
                                      (oTradeCondition.Orders.Count <> 0))

                ' Legs are recomputed after the removal and before the orders are redisplayed, and
                ' the condition is then flagged as changed.
                moTradePlan.IdentifyLegs()
                Call DisplayOrders(nStepIndex, _
                                   oTradeCondition)

                Call ConditionDataChanged(True)

            End If
        Else
            Call MsgBox(DravoNo.modLocalize.TL("You cannot delete the selected order as the condition it is in has already been passed over.", New Object() {}), _
                            MsgBoxStyle.Information, _
                            DravoNo.modLocalize.TL("Add Order Error", New Object() {}))

        End If

    End Sub

    ''' <summary>
    ''' Only absolute offsets are adjusted. For stop or trailing orders and for limit orders, an
    ''' offset of zero or less is replaced by mdCurrentClose. For example, an absolute limit offset
    ''' of 0 with a close of 25.5 becomes 25.5, while point-based offsets stay as they are.
    ''' </summary>
    Private Sub EnsureOrderLevel(ByVal oTPOrder As DravoNo.ITradePlanOrder)

        If EvveRen.COrderUtils.IsStopOrder(oTPOrder.OrderType) OrElse EvveRen.COrderUtils.IsTrailingOrder(oTPOrder.OrderType) Then
            If (oTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.enuAbsolute) AndAlso (oTPOrder.StopOffset <= 0) Then
                oTPOrder.StopOffset = mdCurrentClose
            End If
        End If

        If EvveRen.COrderUtils.IsLimitOrder(oTPOrder.OrderType) Then
            If (oTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.enuAbsolute) AndAlso (oTPOrder.LimitOffset <= 0) Then
                oTPOrder.LimitOffset = mdCurrentClose
            End If
        End If

    End Sub
    ''' <summary>
    ''' bHasOrderOrStop is true for a normal condition with a stop, or for a virtual pre-trade entry
    ''' condition. When true, the type is a timer with no orders and if-then with orders. When
    ''' false, the type is an order block with orders and unknown without. For example, a normal
    ''' condition with no stop and two orders becomes an order block. And and Or do not
    ''' short-circuit here, so every operand is evaluated.
    ''' </summary>
    Private Sub EnsureConditionType(ByVal oCondition As DravoNo.ITradeCondition)
        'Update ConditionType only if it may change
        Dim bHasOrderOrStop As Boolean = (oCondition.VirtualType = DravoNo.ITradeCondition.enuVirtualType.enuNormal And Not oCondition.Stop Is Nothing) Or _
                                            oCondition.VirtualType = DravoNo.ITradeCondition.enuVirtualType.enuVirtualPreTradeEntryCondition
        If bHasOrderOrStop And oCondition.Orders.Count <= 0 Then
            oCondition.ConditionType = DravoNo.ITradeCondition.enuConditionType.enuTimerCondition
        ElseIf bHasOrderOrStop And oCondition.Orders.Count > 0 Then
            oCondition.ConditionType = DravoNo.ITradeCondition.enuConditionType.enuIfThenCondition
        ElseIf Not bHasOrderOrStop And oCondition.Orders.Count > 0 Then
            oCondition.ConditionType = DravoNo.ITradeCondition.enuConditionType.enuOrderBlock
        Else
            oCondition.ConditionType = DravoNo.ITradeCondition.enuConditionType.enuUnknown
        End If
    End Sub

    ''' <summary>
    ''' Shows the builder modally without its symbol button and disposes it once ShowDialog returns.
    ''' Exceptions accepted by FilterNativeException are logged together with sExceptionInfo, and
    ''' all others propagate.
    ''' </summary>
    Private Sub cmdFormulaBuilder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFormulaBuilder.Click

        Dim sExceptionInfo As String = String.Empty

        Try
            Dim frm As New VTVBA100.frmFormulaBuilder
            InitializeFormulaBuilder(frm)
            frm.ShowSymbolButton = False
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sExceptionInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Apply writes the formula into the editor and runs ApplyVBA, leaving the dialog open with its
    ''' handlers still attached.
    ''' </summary>
    Public Sub frmFormulaBuilder_ApplyButtonClicked(ByVal sender As Object, ByVal e As VTVBA100.FormulaBuilderEventArgs)
        Dim sExceptionInfo As String = String.Empty

        Try
            moTextEditorControl.Text = e.FormulaText
            ApplyVBA()
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sExceptionInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel leaves the editor text unchanged and only detaches and closes the dialog.
    ''' </summary>
    Public Sub frmFormulaBuilder_CancelButtonClicked(ByVal sender As Object, ByVal e As VTVBA100.FormulaBuilderEventArgs)
        Dim sExceptionInfo As String = String.Empty

        Try
            TerminateFormulaBuilder(DirectCast(sender, VTVBA100.frmFormulaBuilder))
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sExceptionInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' OK copies the formula into the editor and closes the dialog, but unlike Apply it does not
    ''' call ApplyVBA, so nothing is compiled or stored on the condition.
    ''' </summary>
    Public Sub frmFormulaBuilder_OKButtonClicked(ByVal sender As Object, ByVal e As VTVBA100.FormulaBuilderEventArgs)
        Dim sExceptionInfo As String = String.Empty

        Try
            moTextEditorControl.Text = e.FormulaText
            TerminateFormulaBuilder(DirectCast(sender, VTVBA100.frmFormulaBuilder))
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sExceptionInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds the dialog with the editor's current text. The three handlers attached here are
    ''' removed by TerminateFormulaBuilder, so the two methods must stay in step.
    ''' </summary>
    Private Sub InitializeFormulaBuilder(ByVal oFrm As VTVBA100.frmFormulaBuilder)
        oFrm.Initialize(DravoNo.modLocalize.TL("Edit", New Object() {}), Editor.Enums.UserType.eOrderRoutes)
        oFrm.ShowSaveToLibraryButton = False
        oFrm.FormulaText = Me.moTextEditorControl.Text

        AddHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        AddHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        AddHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked
    End Sub

    ''' <summary>
    ''' Detaches the same three handlers before closing, so the closed form raises nothing further
    ''' into this control. The editor is then refreshed to show the text it received.
    ''' </summary>
    Private Sub TerminateFormulaBuilder(ByVal oFrm As VTVBA100.frmFormulaBuilder)

        RemoveHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        RemoveHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        RemoveHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked

        Call oFrm.Close()

        Call moTextEditorControl.Refresh()
    End Sub

    Private Sub ApplyVBA()

        Dim nStepIndex As Integer
        Dim nConditionIndex As Integer
        Dim bInPast As Boolean
        Dim oTradeCondition As DravoNo.ITradeCondition
        Dim sErr As String

        Call GetCurrentSelections(nStepIndex, _
                                nConditionIndex, _
                                bInPast)

        Dim sVBA As String
        sVBA = moTextEditorControl.Text.Trim

        ' The trimmed script is compiled against the selected step and condition indices. On
        ' failure nothing is stored and the compiler message in sErr is shown.
        If CVBAUtils.CompileScript(nStepIndex, nConditionIndex, sVBA, sErr) = False Then
            MsgBox(DravoNo.modLocalize.TL("A compiler error was encountered with your VBA Script: '%1'", New Object() {sErr}), _
                    MsgBoxStyle.Information, _
                    DravoNo.modLocalize.TL("VBA Compiler Error", New Object() {}))

        Else

            ' On success the rule is stored on the condition and mirrored into the VBARule column
            ' of the first row of mdvStopOptions.
            oTradeCondition = moTradePlan.Steps.Item(nStepIndex).Conditions.Item(nConditionIndex)
            oTradeCondition.VBARule = sVBA
            mdvStopOptions.Item(0)("VBARule") = oTradeCondition.VBARule

            ' The whole plan is then compiled in the global mode. A failure here is only reported,
            ' and the rule stored above stays in place.
            If CVBAUtils.CompilePlan(VTUtility100.modUtilityMain.goGlobals.Mode, moTradePlan, sErr) = False Then
                MsgBox(DravoNo.modLocalize.TL("An error was encountered while compiling the TradePlan: '%1'", New Object() {sErr}), _
                   MsgBoxStyle.Information, _
                   DravoNo.modLocalize.TL("VBA Compiler Error", New Object() {}))
            End If

        End If

    End Sub

#End Region 'FormulaBuilder Handling

    ''' <summary>
    ''' Exposes the order support object that AddOrderToCondition queries for supported actions and
    ''' time-in-force values.
    ''' </summary>
    Friend ReadOnly Property OrderSupport() As DravoNo.IOrderSupport
        Get
            Return moOrderSupport
        End Get
    End Property

    Friend Enum enuTradePlanSelection
        enuNone = 0
        enuTradeStep = 1
        enuTradeCondition = 2
    End Enum

    Friend Delegate Sub OnRefreshChartEventHandler()


End Class
