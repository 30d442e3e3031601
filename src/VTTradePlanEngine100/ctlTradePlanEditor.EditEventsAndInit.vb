' Handles the trade plan editor's grid, checkbox, button and text editor events, and builds its
' data tables and grids at startup. Initialize must run first, because it stores the shared
' collaborators (moTradePlan users such as moOTUtility, mcolStops, moOrderSupport, mdelAddParam)
' and builds the tables the grids bind to. Most edits find the step and condition being edited
' through GetCurrentSelections, write the change into moTradePlan, and then report it through
' ConditionDataChanged or UpdateStopData. When mdelAddParam is set, the stop grids switch to a
' picking mode: edits are blocked and a left click sends a parameter path to the delegate. mbInit
' is raised while controls are set from code, and several handlers check it so they do not write
' those values back.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports DravoNo
Imports DravoNo.CStrategyBlockBase
Imports VTUtility100.modDBUtils
Imports VTUtility100.modAppUtils
Imports EvveRen
Imports Editor
Imports Editor.Document
Partial Public Class ctlTradePlanEditor
    Inherits DravoNo.ctlBase
    
#Region " Windows Form Designer generated code "
    
#End Region

#Region " Menus "
    
#End Region

#Region " Members "
    
#End Region

    ''' <summary>
    ''' Keeps the Enabled checkbox column exclusive. Before the edited cell's new value is
    ''' committed, every row that is currently enabled is cleared, so at most the edited row ends up
    ''' enabled. In picking mode (mdelAddParam set) every column edit is cancelled instead, which
    ''' makes the grid read-only.
    ''' </summary>
    Private Sub tdbVirtuals_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles tdbVirtuals.BeforeColUpdate
        Dim sNativeInfo As String = String.Empty
        Dim dv As DataView
        Dim drv As DataRowView
        Try
            If mdelAddParam Is Nothing Then
                If StrComp("ENABLED", e.Column.DataColumn.DataField, CompareMethod.Text) = 0 Then
                    dv = New DataView(mdtVirtuals)
                    dv.RowFilter = "[Enabled] = True"
                    If dv.Count > 0 Then
                        For Each drv In dv
                            drv("Enabled") = False
                        Next
                    End If
                End If
            Else
                e.Cancel = True
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Commits Enabled and Show edits to mdtVirtuals as soon as the checkbox changes, rather than
    ''' when the user leaves the row, so AfterUpdate can apply the choice to the condition right
    ''' away.
    ''' </summary>
    Private Sub tdbVirtuals_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbVirtuals.AfterColUpdate
        Dim sNativeInfo As String = String.Empty
        Try
            If StrComp("ENABLED", e.Column.DataColumn.DataField, CompareMethod.Text) = 0 Or StrComp("SHOW", e.Column.DataColumn.DataField, CompareMethod.Text) = 0 Then
                tdbVirtuals.UpdateData()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the checked virtuals row into the selected condition's virtual settings. The row text
    ''' "No Condition" gives vtNone, and "OmniScript" gives vtOmniScript with no stop. Any other
    ''' text is used as a key into mcolStops to get the value passed to CreateStop, which gives
    ''' vtStop. If no row is enabled, the result is vtNone.
    ''' </summary>
    Private Sub tdbVirtuals_AfterUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbVirtuals.AfterUpdate
        Dim sNativeInfo As String = String.Empty
        Dim bStepOnly As Boolean
        Dim dv As DataView
        Dim iCondition, iStep As Integer
        Try
            dv = New DataView(mdtVirtuals)
            GetCurrentSelections(iStep, iCondition, bStepOnly)
            ' A negative step or condition index means nothing usable is selected, so nothing is
            ' written.
            If iStep < 0 Or iCondition < 0 Then
                Exit Sub
            End If
            Dim oCondition As ITradeCondition = moTradePlan.Steps(iStep).Conditions(iCondition)
            dv.RowFilter = "[Enabled] = True"
            If dv.Count > 0 Then
                ' Only the first enabled row is read. The exclusive handling in BeforeColUpdate
                ' normally leaves at most one row enabled.
                Dim sCondition As String = CStr(dv(0)("Condition"))
                If StrComp(sCondition, "No Condition", CompareMethod.Text) = 0 Then
                    oCondition.Stop = Nothing
                    oCondition.VirtualType = ITradeCondition.enuVirtualType.vtNone
                ElseIf StrComp(sCondition, "OmniScript", CompareMethod.Text) = 0 Then
                    oCondition.Stop = Nothing
                    oCondition.VirtualType = ITradeCondition.enuVirtualType.vtOmniScript
                Else
                    ' The new stop is assigned to the condition before GetVirtualParameters
                    ' receives that condition, and VirtualType is set only after both steps have
                    ' run.
                    oCondition.Stop = moOTUtility.CreateStop(CStr(mcolStops(sCondition)))
                    GetVirtualParameters(oCondition)
                    oCondition.VirtualType = ITradeCondition.enuVirtualType.vtStop
                End If
            Else
                oCondition.Stop = Nothing
                oCondition.VirtualType = ITradeCondition.enuVirtualType.vtNone
            End If
            dv.Dispose()
            ' Reports the change once, after the condition's Stop and VirtualType have both been
            ' updated.
            ConditionDataChanged(True)
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks that the edited parameter text parses as Single and puts back the old value if it
    ''' does not. The grid is taken from sender, not from tdbStopParams, because the expanded view
    ''' dialog reuses this handler for its own grid.
    ''' </summary>
    Private Sub tdbStopParams_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles tdbStopParams.BeforeColUpdate
        Dim sNativeInfo As String = String.Empty
        Try
            Dim grd As C1.Win.C1TrueDBGrid.C1TrueDBGrid = TryCast(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            If grd Is Nothing Then
                Exit Sub
            End If
            ' With no current row and no selected rows there is no cell to validate.
            If grd.Bookmark < 0 AndAlso grd.SelectedRows.Count = 0 Then
                Exit Sub
            End If
            If Not VTUtility100.CGrid.ValidateGridData(e, Type.GetType("System.Single"), grd.Columns(e.ColIndex).Text) Then
                grd.Columns(e.ColIndex).Text = CStr(e.OldValue)
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each committed parameter edit is passed through UpdateStopData, the same path the unit combo
    ''' and the option buttons use.
    ''' </summary>
    Private Sub tdbStopParams_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbStopParams.AfterColUpdate
        Dim sNativeInfo As String = String.Empty
        Try
            UpdateStopData()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' In picking mode, a left click on a parameter row sends its path to mdelAddParam. In any
    ''' mode, a right click opens the stop parameter menu. Outside picking mode, a left click does
    ''' nothing.
    ''' </summary>
    Private Sub tdbStopParams_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tdbStopParams.MouseUp
        Dim sNativeInfo As String = String.Empty
        Dim sParamPath() As String
        Dim bStepOnly As Boolean
        Dim iCondition, iStep As Integer
        Try
            Dim grd As C1.Win.C1TrueDBGrid.C1TrueDBGrid = TryCast(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            If grd Is Nothing Then
                Exit Sub
            End If
            If e.Button = MouseButtons.Left Then
                If mdelAddParam Is Nothing Then
                    Exit Sub
                End If
                GetCurrentSelections(iStep, iCondition, bStepOnly)
                If iStep < 0 Or iCondition < 0 Then
                    Exit Sub
                End If
                Dim sParamName As String
                ' The stop name comes from the current row of the virtuals grid, while the
                ' parameter name comes from the grid that was clicked, which may be the expanded
                ' view's grid.
                Dim sStopName As String = CStr(tdbVirtuals.Columns("Condition").CellValue(tdbVirtuals.Row))
                sParamName = CStr(grd.Columns("Parameter Name").CellValue(grd.Row))
                ' Builds a seven-slot path: three leading Nothing slots, then 1-based step and
                ' condition labels, the stop name and the parameter name. For example, iStep 0 and
                ' iCondition 2 give "Step 1" and "Condition 3".
                sParamPath = New String() {Nothing, Nothing, Nothing, "Step " & (iStep + 1).ToString(), "Condition " & (iCondition + 1).ToString(), sStopName, sParamName}
                mdelAddParam.Invoke(sParamPath, enuFieldType.ftStopParameter, False, 0.0F, 0.0F, 0.0F)
                Exit Sub
            End If
            ' The menu is shown only for the inline grid. The same handler is also attached to the
            ' expanded view's grid, and that grid does not show the menu.
            If e.Button = MouseButtons.Right AndAlso grd Is tdbStopParams Then
                mnuStopParams.Show(grd, New Point(e.X, e.Y))
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' A change of unit (ATR, Percent or Points) is applied to the stop through UpdateStopData.
    ''' </summary>
    Private Sub Virtuals_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVirtualUnits.SelectedIndexChanged
        Dim sNativeInfo As String = String.Empty
        Try
            UpdateStopData()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' The session test checkbox and all the close, threshold, entry-price and test-bar option
    ''' buttons share this one handler, which passes each change to UpdateStopData.
    ''' </summary>
    Private Sub Virtuals_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTestStopInSession.CheckedChanged, optClosePrice.CheckedChanged, optUseThreshold.CheckedChanged, optEntryClose.CheckedChanged, optEntryHighLow.CheckedChanged, optEntryOpen.CheckedChanged, optEntryEntry.CheckedChanged, optTestBar.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            UpdateStopData()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds or removes the order that depends on the selected condition's virtual stop on the
    ''' underlyer leg. It does nothing unless the plan has an underlyer leg, a step and condition
    ''' are selected, the condition's type is vtStop, and its stop name is found in
    ''' mdtStopOptionsBase. The StopLossType value from that table decides between a virtual stop
    ''' order and a virtual limit order.
    ''' </summary>
    Private Sub chkVirtualBrokerStop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVirtualBrokerStop.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Dim bHasDependent, bStepOnly, bStopLoss As Boolean
        Dim dv As DataView
        Dim iCondition, iStep, iLegID As Integer
        Dim oCondition As ITradeCondition
        Dim oOrder, oNewOrder As ITradePlanOrder
        Try
            dv = New DataView(mdtStopOptionsBase)
            iLegID = moTradePlan.UnderlyerLegID()
            If iLegID < 0 Then
                Exit Sub
            End If
            GetCurrentSelections(iStep, iCondition, bStepOnly)
            If iStep < 0 OrElse iCondition < 0 Then
                Exit Sub
            End If
            oCondition = moTradePlan.Steps(iStep).Conditions(iCondition)
            If oCondition.VirtualType <> ITradeCondition.enuVirtualType.vtStop Then
                Exit Sub
            End If
            ' The stop name is passed through SQLFixup before it is placed inside the quoted
            ' RowFilter literal. If no options row matches, the handler stops here.
            dv.RowFilter = "[StopName] = '" & VTLoadSave100.modGeneral.SQLFixup(oCondition.StopInfo.sName) & "'"
            If dv.Count > 0 Then
                bStopLoss = CBool(dv(0)("StopLossType"))
            Else
                Exit Sub
            End If
            bHasDependent = COrderUtils.HasVirtualDependent(oCondition, iLegID, bStopLoss)
            ' The order list is changed only when the checkbox and the existing order disagree.
            ' Checking the box when a dependent order already exists, or clearing it when none
            ' exists, leaves the orders as they are.
            If chkVirtualBrokerStop.Checked Then
                If Not bHasDependent Then
                    ' The loop runs over OrdersCopy so that removing items from Orders() does not
                    ' change the collection being enumerated. Any existing order for the underlyer
                    ' leg is removed before the new one is added, so only one remains.
                    For Each oOrder In oCondition.OrdersCopy()
                        If oOrder.LegID = iLegID Then
                            oCondition.Orders().Remove(oOrder)
                        End If
                    Next
                    oNewOrder = New CTradePlanOrder()
                    oNewOrder.LegID = iLegID
                    ' An options template gives an option order, and any other template target
                    ' gives a stock order. The new order is always GTC and uses the default route.
                    If moTradePlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.ttOptions Then
                        oNewOrder.OrderClass = IOrder.enuOrderClass.ocOption
                    Else
                        oNewOrder.OrderClass = IOrder.enuOrderClass.ocStock
                    End If
                    oNewOrder.OrderTIF = IOrder.enuTimeInForce.tifGTC
                    oNewOrder.OrderRoute = moOrderSupport.DefaultRoute
                    CTradePlanUtils.SetOrderAction(moTradePlan, oNewOrder, iStep)
                    oCondition.Orders().Add(oNewOrder)
                    ' The order type and its offset unit are set after the order has been added to
                    ' the list. Stop-loss stops give a stop-type order with a virtual stop offset
                    ' unit; other stops give a limit-type order with a virtual limit offset unit.
                    If bStopLoss Then
                        oNewOrder.OrderType = IOrder.enuOrderType.otVirtualStop
                        oNewOrder.StopOffsetUnit = IOrder.enuOffsetUnit.ouVirtual
                    Else
                        oNewOrder.OrderType = IOrder.enuOrderType.otVirtualLimit
                        oNewOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.ouVirtual
                    End If
                    ConditionDataChanged(True)
                End If
            ElseIf Not chkVirtualBrokerStop.Checked Then
                If bHasDependent Then
                    For Each oOrder In oCondition.OrdersCopy()
                        If oOrder.LegID = iLegID Then
                            oCondition.Orders().Remove(oOrder)
                        End If
                    Next
                    ConditionDataChanged(True)
                End If
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the shown stop's parameters and options to the defaults of a newly created stop with
    ''' the same name. The stop name is read from the first parameter row. Row i of mdvStopParams
    ''' receives parameter i's fixed value, so the view's row order must match the parameter order.
    ''' </summary>
    Private Sub cmdVirtualDefaults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdVirtualDefaults.Click
        Dim sNativeInfo As String = String.Empty
        Try
            If mbInit Then
                Exit Sub
            End If
            If mdvStopParams.Count > 0 Then
                Dim i As Integer
                Dim oStop As CStopBase
                Dim sStopName As String = CStr(mdvStopParams(0)("StopName"))
                oStop = moOTUtility.CreateStop(CStr(mcolStops(sStopName)))
                If oStop Is Nothing Then
                    Exit Sub
                End If
                For i = 0 To oStop.NumParameters - 1
                    mdvStopParams(i)("Value") = oStop.ParameterFixedValue(i)
                    mdtStopParams.AcceptChanges()
                Next
                ' mbInit stays raised while the option controls are set from code, and the Finally
                ' block clears it even if a step throws. That way handlers that test mbInit, such
                ' as chkEnableSearch and chkCloseAll, are not left disabled. One UpdateStopData
                ' call then applies the final state.
                mbInit = True
                Try
                    ' If the plan has no underlyer leg, the entry calculation is forced to Close
                    ' before the matching option button is chosen.
                    If moTradePlan.UnderlyerLegID() < 0 Then
                        oStop.EntryCalcOption = INSStops.enuEntryCalcOptions.ecClose
                    End If
                    Select Case oStop.EntryCalcOption
                        Case INSStops.enuEntryCalcOptions.ecHighLow
                            optEntryHighLow.Checked = True
                        Case INSStops.enuEntryCalcOptions.ecClose
                            optEntryClose.Checked = True
                        Case INSStops.enuEntryCalcOptions.ecEntry
                            optEntryEntry.Checked = True
                        Case INSStops.enuEntryCalcOptions.ecOpen
                            optEntryOpen.Checked = True
                    End Select
                    optClosePrice.Checked = oStop.UseClosePrice
                    optUseThreshold.Checked = True
                    optTestTick.Checked = True
                    chkTestStopInSession.Checked = True
                    ' Converts the stop unit to a combo index with CInt(Unit) - 1. A unit value of
                    ' 1 selects index 0, the first entry (ATR) in the list Initialize builds.
                    cmbVirtualUnits.SelectedIndex = CInt(oStop.Unit) - 1
                    oStop.Dispose()
                Finally
                    mbInit = False
                End Try
                UpdateStopData()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each edit in the rule editor stores the whole trimmed text as the selected condition's
    ''' VBARule, so the condition always holds the editor's latest contents.
    ''' </summary>
    Private Sub moTextEditorControl_DocumentChanged(ByVal sender As Object, ByVal e As DocumentEventArgs) Handles moTextEditorControl.DocumentChanged
        Dim sNativeInfo As String = String.Empty
        Dim bStepOnly As Boolean
        Dim iCondition, iStep As Integer
        Try
            GetCurrentSelections(iStep, iCondition, bStepOnly)
            Dim oCondition As ITradeCondition = moTradePlan.Steps(iStep).Conditions(iCondition)
            oCondition.VBARule = e.Document.TextContent.Trim()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub mnuStopParamsExpandedView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStopParamsExpandedView.Click
        Dim sNativeInfo As String = String.Empty
        Try
            ' The modal dialog works on the same mdvStopParams view and receives the inline grid's
            ' three handlers. Edits made there are validated, applied and picked in the same way
            ' as in the inline grid.
            Using frm As New frmStopParameters()
                frm.Initialize(mdvStopParams, AddressOf tdbStopParams_BeforeColUpdate, AddressOf tdbStopParams_AfterColUpdate, AddressOf tdbStopParams_MouseUp)
                frm.ShowDialog(Me)
            End Using
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Dim sNativeInfo As String = String.Empty
        Try
            ApplyVBA()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' The mbInit guard keeps checkbox states that are set from code while loading from being
    ''' written back into the plan's search settings.
    ''' </summary>
    Private Sub chkEnableSearch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableSearch.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            If mbInit Then
                Exit Sub
            End If
            moTradePlan.OptionSearchSettings.SearchOptionSpace = chkEnableSearch.Checked
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdOrderAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOrderAdd.Click
        Dim sNativeInfo As String = String.Empty
        Try
            AddOrder()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub chkCloseAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCloseAll.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            ' Same mbInit guard as the search checkbox: only a change made by the user updates
            ' CloseAllOnComplete.
            If Not mbInit Then
                moTradePlan.CloseAllOnComplete = chkCloseAll.Checked
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub
    
    ''' <summary>
    ''' Stores the collaborators the handlers use and wires the step and condition menus. It then
    ''' builds the data tables, then the grids bound to them, and finally creates the rule text
    ''' editor. A non-Nothing delAddParam puts the stop parameter grids into picking mode for the
    ''' life of the control.
    ''' </summary>
    Friend Sub Initialize(ByVal oOrderSupport As IOrderSupport, ByVal oOTUtility As IOTUtility, ByVal colStops As SortedList, ByVal oIni As VTUtility100.CIni, ByVal dCurrentClose As Double, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter)
        moOrderSupport = oOrderSupport
        moOTUtility = oOTUtility
        mcolStops = colStops
        mdCurrentClose = dCurrentClose
        mdelAddParam = delAddParam
        
        AddHandler mnuInsertStep.Click, AddressOf InsertTradeStep
        AddHandler mnuDeleteStep.Click, AddressOf DeleteTradeStep
        AddHandler mnuStartStep.Click, AddressOf StartTradeStep
        AddHandler mnuAddCondition.Click, AddressOf AddCondition
        AddHandler mnuRemoveCondition.Click, AddressOf RemoveCondition

        ' The order of these items matters: cmdVirtualDefaults maps a stop unit to an index in
        ' this list.
        cmbVirtualUnits.Items.Add(TL("ATR"))
        cmbVirtualUnits.Items.Add(TL("Percent"))
        cmbVirtualUnits.Items.Add(TL("Points"))
        cmbVirtualUnits.SelectedIndex = 0

        ' The tables are created before the grids because the grid setup binds to them and refers
        ' to their columns.
        InitTradePlanData()
        InitStopParamsData()
        InitStopOptionsData()
        InitVirtualsData(oIni, mcolStops)

        InitTradePlanGrid()
        InitVirtualsGrid()
        InitStopParamsGrid()
        ' In picking mode the hand cursor shows that clicking a parameter row selects it.
        If (Not mdelAddParam Is Nothing) Then
            tdbStopParams.Cursor = Cursors.Hand
        End If
        ' Widens the right padding of the orders panel by the width of a vertical scroll bar,
        ' keeping the other three sides as they are.
        flpOrders.Padding = New System.Windows.Forms.Padding(flpOrders.Padding.Left, flpOrders.Padding.Top, SystemInformation.VerticalScrollBarWidth, flpOrders.Padding.Bottom)

        ' The editor is created in code, not by the designer. Assigning it to the WithEvents field
        ' is what connects the DocumentChanged handler. It is then passed, along with
        ' lblVBAEditor, to SetControlSize.
        moTextEditorControl = New Editor.TextEditorControl(True, VTUtility100.modAppUtils.AppPath, msLanguageDll)
        moTextEditorControl.ShowLineNumbers = False
        SetControlSize(moTextEditorControl, lblVBAEditor)
    End Sub

    ''' <summary>
    ''' One row per step and condition. StepNumber, ConditionNumber and Locked are kept for use in
    ''' code and are hidden in the grid.
    ''' </summary>
    Private Sub InitTradePlanData()
        mdtTradePlan = New DataTable("TradePlanData")
        mdtTradePlan.Columns.Add("Step", GetType(Integer))
        mdtTradePlan.Columns.Add("Condition", GetType(String))
        mdtTradePlan.Columns.Add("OrdersSummary", GetType(String))
        mdtTradePlan.Columns.Add("Next", GetType(Integer))
        mdtTradePlan.Columns.Add("StepNumber", GetType(Integer))
        mdtTradePlan.Columns.Add("ConditionNumber", GetType(Integer))
        mdtTradePlan.Columns.Add("Locked", GetType(Boolean))
    End Sub

    ''' <summary>
    ''' Step and Next are shown through the FormatText event, and OrdersSummary and Next get
    ''' per-cell styles from fetch events. Only Next can be edited. The data binding is done last,
    ''' with holdFields True, so the column setup made above is kept.
    ''' </summary>
    Private Sub InitTradePlanGrid()
        VTUtility100.CGrid.InitGrid(tdbTPView)
        moGridTradePlan = New VTUtility100.CGrid(tdbTPView, VTUtility100.CGrid.enuMultiSelect.flxMultiSelect, False)
        tdbTPView.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        tdbTPView.FetchRowStyles = True
        tdbTPView.Columns("Step").NumberFormat = "FormatText Event"
        tdbTPView.Columns("Next").NumberFormat = "FormatText Event"
        tdbTPView.Splits(0).DisplayColumns("OrdersSummary").FetchStyle = True
        tdbTPView.Splits(0).DisplayColumns("Next").FetchStyle = True
        tdbTPView.Splits(0).DisplayColumns("StepNumber").Visible = False
        tdbTPView.Splits(0).DisplayColumns("ConditionNumber").Visible = False
        tdbTPView.Splits(0).DisplayColumns("Locked").Visible = False
        tdbTPView.Splits(0).DisplayColumns("Step").Merge = C1.Win.C1TrueDBGrid.ColumnMergeEnum.None
        tdbTPView.Splits(0).DisplayColumns("Step").Locked = True
        tdbTPView.Splits(0).DisplayColumns("Condition").Locked = True
        tdbTPView.Splits(0).DisplayColumns("OrdersSummary").Locked = True
        tdbTPView.Splits(0).DisplayColumns("Next").Locked = False
        tdbTPView.SetDataBinding(mdtTradePlan, "", True)
    End Sub

End Class
