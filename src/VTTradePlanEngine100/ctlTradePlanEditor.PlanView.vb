' Builds and drives the plan view of the trade plan editor. It has three grids: a top grid with
' one row for each step and condition (mdtTradePlan), a virtuals grid listing the stop conditions
' on offer, and a stop-parameters grid bound to a separate copy of the base stop tables for each
' condition. EditTradePlan loads a plan, seeds a parameter table and an options table for each
' "step_condition" key, then calls DisplayTradePlan to rebuild the top grid and select a row.
' GetCurrentSelections reads the selection back from hidden grid columns, and SetupTabs,
' ConditionDataChanged, the update methods and the menu handlers all use it to decide what to show
' or change. The shared mbInit flag makes the update paths return at once while EditTradePlan or
' another update is running, so grid events raised during that work do not repeat it.
Imports DravoNo
Imports VTUtility100
Imports EvveRen

Imports C1.Win.C1TrueDBGrid

Partial Public Class ctlTradePlanEditor
    Inherits ctlBase

    ''' <summary>
    ''' Adds one virtuals row for each stop name in colStops whose Show setting is true, skipping
    ''' "Reversing Signals", then appends an OmniScript row last. Each virtual also writes rows into
    ''' the base stop parameter and option tables, so InitStopParamsData and InitStopOptionsData
    ''' must run before this method.
    ''' </summary>
    Private Sub InitVirtualsData(ByVal oIni As CIni, ByVal colStops As SortedList)
        'setup the data table
        mdtVirtuals = New DataTable("Virtuals")
        ' AddVirtualCondition sets Enabled to False and Condition to the stop name, but it never
        ' sets Show, so new rows keep that column's default value.
        mdtVirtuals.Columns.Add(New DataColumn("Enabled", System.Type.GetType("System.Boolean")))
        mdtVirtuals.Columns.Add(New DataColumn("Condition", System.Type.GetType("System.String")))
        mdtVirtuals.Columns.Add(New DataColumn("Show", System.Type.GetType("System.Boolean")))
        mdvVirtuals = New DataView(mdtVirtuals)

        'now hook up the virtual data to conditions
        Dim bEnable As Boolean
        'load the settings 
        For Each strName As String In colStops.Keys
            ' The comparison ignores case, so "reversing signals" is skipped as well.
            If StrComp(strName, "Reversing Signals", CompareMethod.Text) <> 0 Then
                ' Reads the Show setting stored under the name "Virtuals_" plus the stop name, and
                ' defaults to True when no value is saved. For example, a stop named Trailing
                ' reads "Virtuals_Trailing".
                bEnable = oIni.LoadData(String.Format("{0}_{1}", _
                                        "Virtuals", strName), "Show", True)
                If bEnable = True Then
                    AddVirtualCondition(strName)
                End If
            End If
        Next
        ' OmniScript is added whatever the ini settings say and whether or not colStops holds it.
        ' It takes the branch in AddVirtualCondition that needs no stop object.
        AddVirtualCondition("OmniScript")

    End Sub

    ''' <summary>
    ''' Binds tdbVirtuals to mdvVirtuals, so InitVirtualsData must have created that view first.
    ''' </summary>
    Private Sub InitVirtualsGrid()

        'setup the appeareance
        CGrid.InitGrid(tdbVirtuals)

        moGridVirtuals = New CGrid(tdbVirtuals, CGrid.enuMultiSelect.enuMultiRange, False)
        ' Index 2 is the third table column, Show, in the order the columns were added.
        moGridVirtuals.AddColToNoSelectList(2)

        'disable add/delete
        tdbVirtuals.MarqueeStyle = MarqueeEnum.NoMarquee
        tdbVirtuals.AllowColSelect = False
        ' Locks the Condition column so the stop name shown in each row cannot be edited in the
        ' grid.
        tdbVirtuals.Splits(0).DisplayColumns("Condition").Locked = True
        tdbVirtuals.SetDataBinding(mdvVirtuals, "", True)
    End Sub


  ''' <summary>
  ''' Base parameter table with one row per stop parameter, identified by StopName and Parameter
  ''' Num. EditTradePlan and SetupTabs copy it for each condition, and the copy is what the grid
  ''' edits.
  ''' </summary>
  Private Sub InitStopParamsData()
    'setup the appeareance
    mdtStopParamsBase = New DataTable("StopParameters")
    mdtStopParamsBase.Columns.Add("StopName", GetType(System.String))
    mdtStopParamsBase.Columns.Add("Parameter Num", GetType(System.Int32))
    mdtStopParamsBase.Columns.Add("Parameter Name", GetType(System.String))
    mdtStopParamsBase.Columns.Add("Value", GetType(System.Single))
    mdvStopParams = New DataView(mdtStopParamsBase)
  End Sub

  ''' <summary>
  ''' Base options table with one row per stop, plus an OmniScript row. It is copied for each
  ''' condition alongside the parameter table.
  ''' </summary>
  Private Sub InitStopOptionsData()
    'setup the appearance
    mdtStopOptionsBase = New DataTable("StopOptions")
    mdtStopOptionsBase.Columns.Add("StopName", GetType(System.String))
    mdtStopOptionsBase.Columns.Add("EntryCalcOption", GetType(System.Int32))
    mdtStopOptionsBase.Columns.Add("UseClose", GetType(System.Boolean))
    mdtStopOptionsBase.Columns.Add("UseInitialOrderLevel", GetType(System.Boolean))
    mdtStopOptionsBase.Columns.Add("UseThreshold", GetType(System.Boolean))
    mdtStopOptionsBase.Columns.Add("TestTick", GetType(System.Boolean))
    mdtStopOptionsBase.Columns.Add("InSession", GetType(System.Boolean))
    mdtStopOptionsBase.Columns.Add("PriceBased", GetType(System.Boolean))
    mdtStopOptionsBase.Columns.Add("StopLossType", GetType(System.Boolean))
    mdtStopOptionsBase.Columns.Add("StopUnit", GetType(System.Int32))
    mdtStopOptionsBase.Columns.Add("VBARule", GetType(System.String))
    mdvStopOptions = New DataView(mdtStopOptionsBase)

  End Sub


  ''' <summary>
  ''' The first binding is to the view over the base table. SetupTabs later rebinds the grid to a
  ''' view over the selected condition's own copy.
  ''' </summary>
  Private Sub InitStopParamsGrid()
    'setup the appeareance
    CGrid.InitGrid(tdbStopParams)

    moGridStopParams = New CGrid(tdbStopParams, CGrid.enuMultiSelect.enuMultiRange, False)


    'disable add/delete
    tdbStopParams.MarqueeStyle = MarqueeEnum.NoMarquee
    tdbStopParams.Splits(0).DisplayColumns("Parameter Name").Locked = True
    tdbStopParams.SetDataBinding(mdvStopParams, "", True)

  End Sub

    ''' <summary>
    ''' Adds a disabled virtuals row for the name. OmniScript gets a fixed options row and no
    ''' parameter rows. Any other name builds a stop from mcolStops to read its parameters and
    ''' options, so that name must be a key in mcolStops.
    ''' </summary>
    Private Sub AddVirtualCondition(ByVal sName As String)

        Dim nNewRow As DataRow
        Dim nNewOptionsRow As DataRow
        Dim oStop As CStopBase

            nNewRow = mdtVirtuals.NewRow
            nNewRow("Enabled") = False
            nNewRow("Condition") = sName
            mdtVirtuals.Rows.Add(nNewRow)

        ' OmniScript uses fixed defaults: the close for entry calculation, in-session only, dollar
        ' units and an empty VBA rule. It has no parameter rows, so its stop-parameters grid is
        ' empty.
        If StrComp(sName, "OmniScript", CompareMethod.Text) = 0 Then
            nNewOptionsRow = mdtStopOptionsBase.NewRow
            nNewOptionsRow("StopName") = "OmniScript"
            nNewOptionsRow("EntryCalcOption") = INSStops.enuEntryCalcOptions.enuClose
            nNewOptionsRow("UseClose") = False
            nNewOptionsRow("UseInitialOrderLevel") = False
            nNewOptionsRow("UseThreshold") = False
            nNewOptionsRow("TestTick") = False
            nNewOptionsRow("InSession") = True
            nNewOptionsRow("PriceBased") = False
            nNewOptionsRow("StopLossType") = False
            nNewOptionsRow("StopUnit") = enuPriceUnit.enuDollars
            nNewOptionsRow("VBARule") = ""
            mdtStopOptionsBase.Rows.Add(nNewOptionsRow)
        Else
            ' The stop object is created only to read its metadata. It is disposed once both
            ' tables have their rows.
            oStop = moOTUtility.CreateStop(mcolStops.Item(sName))
            AddStopParams(oStop)
            AddStopOptions(oStop)
            oStop.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Adds one parameter row for each index from 0 to NumParameters - 1, so a stop with no
    ''' parameters adds nothing. For example, three parameters give rows numbered 0, 1 and 2, which
    ''' SetupTabs sorts by Parameter Num.
    ''' </summary>
    Private Sub AddStopParams(ByVal oStop As CStopBase)

        Dim nParameterIndex As Integer
        Dim nNewRow As DataRow

        For nParameterIndex = 0 To oStop.NumParameters - 1
            nNewRow = mdtStopParamsBase.NewRow
            nNewRow("StopName") = oStop.Name
            nNewRow("Parameter Num") = nParameterIndex
            nNewRow("Parameter Name") = oStop.ParameterName(nParameterIndex)
            ' The Value column has type Single, so the parameter value is converted to Single when
            ' it is stored.
            nNewRow("Value") = oStop.ParameterValue(nParameterIndex)
            mdtStopParamsBase.Rows.Add(nNewRow)
        Next


    End Sub

    ''' <summary>
    ''' Takes UseClose, PriceBased, StopLossType and StopUnit from the stop and fixes the rest.
    ''' Unlike the OmniScript row, it uses the entry price for entry calculation and sets
    ''' UseThreshold and TestTick to True.
    ''' </summary>
    Private Sub AddStopOptions(ByVal oStop As CStopBase)
        Dim nNewOptionsRow As DataRow
        nNewOptionsRow = mdtStopOptionsBase.NewRow
        nNewOptionsRow("StopName") = oStop.Name
        nNewOptionsRow("EntryCalcOption") = INSStops.enuEntryCalcOptions.enuEntryPrice
        nNewOptionsRow("UseClose") = oStop.UseClosePrice
        nNewOptionsRow("UseInitialOrderLevel") = False
        nNewOptionsRow("UseThreshold") = True
        nNewOptionsRow("TestTick") = True
        nNewOptionsRow("InSession") = True
        nNewOptionsRow("PriceBased") = oStop.PriceBased
        nNewOptionsRow("StopLossType") = oStop.StopLossType
        nNewOptionsRow("StopUnit") = oStop.Unit
        nNewOptionsRow("VBARule") = ""
        mdtStopOptionsBase.Rows.Add(nNewOptionsRow)

    End Sub

    ''' <summary>
    ''' Tears down the editor: it clears the add-parameter delegate, deletes the VBA_EDIT_PLAN
    ''' files, detaches the menu handlers, and saves the three grid layouts and the bottom panel
    ''' height to the ini.
    ''' </summary>
    Friend Sub Terminate(ByVal oIni As CIni)
        ' With mdelAddParam cleared, AddStrategyWizardOrderParam returns at once afterwards.
        mdelAddParam = Nothing
        ' This is the same VBA_EDIT_PLAN delete that EditTradePlan runs before each new plan.
        CVBAUtils.DeleteAllVBAFiles(enuMode.BackTest, "VBA_EDIT_PLAN", "", "", enuSymbolType.enuNone)
        RemoveHandler mnuInsertStep.Click, AddressOf InsertTradeStep
        RemoveHandler mnuDeleteStep.Click, AddressOf DeleteTradeStep
        RemoveHandler mnuAddCondition.Click, AddressOf AddCondition
        RemoveHandler mnuRemoveCondition.Click, AddressOf RemoveCondition

        ' Save grid layouts
        CGrid.SaveGrid(oIni, tdbTPView)
        CGrid.SaveGrid(oIni, tdbVirtuals)
        CGrid.SaveGrid(oIni, tdbStopParams)

        ' Save editor panel height
        oIni.SaveData(INI_SECTION_EDITOR, INI_ITEM_PANEL_HEIGHT, pnlBottom.Height)
    End Sub

    ''' <summary>
    ''' Loads a plan into the editor with mbInit set, so grid and checkbox events raised during
    ''' setup skip their update logic. It then displays the plan, selects the requested step and
    ''' condition, and applies the lock and option-search settings.
    ''' </summary>
    Friend Sub EditTradePlan(ByRef oTradePlan As ITradePlan, _
                            ByVal nSelectedStep As Integer, _
                            ByVal nSelectedCondition As Integer, _
                            ByVal bReApply As Boolean, _
                            ByVal bLockEditing As Boolean, _
                            ByVal bShowOptionSearch As Boolean)

        Dim nStepIndex As Integer
        Dim nConditionIndex As Integer
        Dim sKey As String

        mbInit = True
        Try
            moTradePlan = oTradePlan
            mbLockEditing = bLockEditing

            'clear selection
            tdbTPView.SelectedRows.Clear()
            tdbVirtuals.SelectedRows.Clear()

            ' Maps the template target to the allowed order class. Any target other than Trades or
            ' RiskManagement maps to NonManagement.
            If moTradePlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.Trades Then
                mnAllowedClass = IOrder.enuOrderClass.Trading
            ElseIf moTradePlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.RiskManagement Then
                mnAllowedClass = IOrder.enuOrderClass.RiskManagement
            Else
                mnAllowedClass = IOrder.enuOrderClass.NonManagement
            End If

            ' Show menu to allow starting from a selected step.
            mnuStartStep.Visible = bReApply
            mnuStartStep.Enabled = bReApply

            'fill in the stops
            mcolStopParams.Clear()
            ' Both collections are emptied before reseeding, so no keys are left over from a plan
            ' edited earlier.
            mcolStopOptions.Clear()

            'for each step
            For nStepIndex = 0 To moTradePlan.Steps.Count - 1
                'for each condition
                With moTradePlan.Steps(nStepIndex)
                    ' Keys take the form "step_condition", so step 1, condition 2 gives "1_2".
                    ' Each key gets its own Copy of the base tables, including their rows, so
                    ' editing one condition's stop values leaves the other conditions and the base
                    ' tables unchanged.
                    For nConditionIndex = 0 To .Conditions.Count - 1
                        sKey = nStepIndex & "_" & nConditionIndex
                        mcolStopParams.Add(sKey, mdtStopParamsBase.Copy)
                        mcolStopOptions.Add(sKey, mdtStopOptionsBase.Copy)
                    Next nConditionIndex
                End With
            Next nStepIndex

            ' Clears the order controls so that index lookups in UpdateOrder cannot reach controls
            ' left from the previous plan.
            flpOrders.Controls.Clear()
            mlistOrderContols.Clear()
            chkCloseAll.Checked = moTradePlan.CloseAllOnComplete
            ' These assignments can raise CheckedChanged handlers while mbInit is still True.
            chkEnableSearch.Checked = moTradePlan.OptionSearchSettings.SearchOptionSpace

            ' Delete old vba
            CVBAUtils.DeleteAllVBAFiles(enuMode.BackTest, "VBA_EDIT_PLAN", "", "", enuSymbolType.enuNone)

        Finally
            ' mbInit is reset in Finally, so an exception during setup does not leave every update
            ' path blocked.
            mbInit = False
        End Try


        ' display the data
        DisplayTradePlan(moTradePlan, COrderUtils.DefaultRoute, nSelectedStep, nSelectedCondition)

        ' Only allow editing of next step if step is not in use
        tdbTPView.Splits(0).DisplayColumns("Next").Locked = mbLockEditing

        ' Show option search if applying optionspace strategy to symbol
        fraOptionSearch.Visible = bShowOptionSearch
        ' When editing is locked, the option search frame can still be shown but is disabled.
        fraOptionSearch.Enabled = Not mbLockEditing

        ' Show virtuals panel by default
        tabCondition.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Returns, through the ByRef arguments, the step, condition and lock flag stored in the hidden
    ''' columns of the first selected row. A step header row yields condition -1, and with no
    ''' selection all three are -1, -1 and False.
    ''' </summary>
    Friend Sub GetCurrentSelections(ByRef nStep As Integer, ByRef nCondition As Integer, ByRef bLocked As Boolean)
        Dim nSelection As Integer

        If tdbTPView.SelectedRows.Count > 0 Then
            ' Only the first selected row is read, even when a range is selected.
            nSelection = tdbTPView.SelectedRows(0)
            nStep = CInt(tdbTPView.Columns("StepNumber").CellValue(nSelection))
            nCondition = CInt(tdbTPView.Columns("ConditionNumber").CellValue(nSelection))
            bLocked = CBool(tdbTPView.Columns("Locked").CellValue(nSelection))
        Else
            nStep = -1
            nCondition = -1
            bLocked = False
        End If
    End Sub

    ''' <summary>
    ''' Selects the passed step and condition as the active editor item
    ''' </summary>
    ''' <param name="nStepIndex"></param>
    ''' <param name="nConditionIndex"></param>
    ''' <remarks></remarks>
    Friend Sub SetSelections(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer)
        Dim nIndex As Integer

        ' Finds the table row matching both indexes and selects the same index in the grid, so the
        ' grid rows must follow the table order. For a plan whose step 0 has two conditions, the
        ' rows are 0/-1, 0/0, 0/1, 1/-1, so SetSelections(1, -1) selects row 3.
        For nIndex = 0 To mdtTradePlan.Rows.Count - 1
            If CInt(mdtTradePlan.Rows(nIndex).Item("StepNumber")) = nStepIndex And CInt(mdtTradePlan.Rows(nIndex).Item("ConditionNumber")) = nConditionIndex Then
                moGridTradePlan.SelectRow(nIndex)
                Exit For
            End If
        Next nIndex

    End Sub

    ''' <summary>
    '''  Selects a Step. Used for scale-ins when cycling through
    '''  conditions.  
    ''' </summary>
    ''' <param name="nStep"></param>
    ''' <remarks></remarks>
    Friend Sub SetSelectedStep(ByVal nStep As Integer)
        ' nStep is used directly as a grid row index, with no lookup by StepNumber.
        moGridTradePlan.SelectRow(nStep)
    End Sub

    ''' <summary>
    ''' Refreshes a condition's row in the top grid. Only when that condition is the selected one
    ''' does it also check the condition type and redraw its virtuals panel.
    ''' </summary>
    Friend Sub UpdateCondition(ByVal nStep As Integer, ByVal nCondition As Integer)
        ' Display updated condition information
        Dim bLocked As Boolean
        Dim nSelectedCondition As Integer
        Dim nSelectedStep As Integer

        If moTradePlan Is Nothing Then
            Exit Sub
        End If

        If mbInit Then Exit Sub

        mbInit = True
        Try

            ' Only update screen if this is the selected line
            GetCurrentSelections(nSelectedStep, nSelectedCondition, bLocked)

            ' Returning here still runs the Finally block, so mbInit is reset.
            If nStep < 0 OrElse nCondition < 0 Then Exit Sub

            With moTradePlan.Steps(nStep).Conditions(nCondition)

                ' Uses "And", so both comparisons are evaluated. The panel is redrawn only for the
                ' selected row, but the grid row is updated for any condition.
                If nStep = nSelectedStep And nCondition = nSelectedCondition Then
                    ' If condition is new or being viewed under different context
                    ' then render style or virtuals tabs and show condition virtuals
                    EnsureConditionType(moTradePlan.Steps(nStep).Conditions(nCondition))
                    ShowVirtualData(moTradePlan.Steps(nStep).Conditions(nCondition), nStep, bLocked)
                End If

                ' Update top data grid
                UpdateCondition(nStep, nCondition, .ConditionSummary, .OrdersSummary(False, 0, Nothing, -1, False), .NextStep)

            End With
        Finally
            mbInit = False
        End Try

    End Sub


    ''' <summary>
    ''' Works like UpdateCondition and also pushes the order at nOrderIndex into its ctlOrder when
    ''' that condition is selected, has orders, and order controls exist. nOrderIndex indexes both
    ''' .Orders and mlistOrderContols, so the control list must follow the order list.
    ''' </summary>
    Friend Sub UpdateOrder(ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrderIndex As Integer)
        Dim bLocked As Boolean
        Dim ctl As ctlOrder
        Dim nSelectedCondition As Integer
        Dim nSelectedStep As Integer
        Dim oOrder As ITradePlanOrder

        If moTradePlan Is Nothing Then
            Exit Sub
        End If

        If mbInit Then Exit Sub

        mbInit = True
        Try
            ' Only update screen if this is the selected line
            GetCurrentSelections(nSelectedStep, nSelectedCondition, bLocked)

            With moTradePlan.Steps(nStep).Conditions(nCondition)

                ' Check if user selected step from drop down
                If nStep = nSelectedStep And nCondition = nSelectedCondition AndAlso .Orders.Count > 0 Then
                    ' If condition is new or being viewed under different context
                    ' then render style or virtuals tabs and show condition virtuals
                    EnsureConditionType(moTradePlan.Steps(nStep).Conditions(nCondition))
                    ShowVirtualData(moTradePlan.Steps(nStep).Conditions(nCondition), nStep, bLocked)

                    ' Display changes (if any).  They are needed when
                    ' trade plan completes and last order is loaded.
                    If mlistOrderContols.Count > 0 Then
                        ' The same index is used for the order and its control.
                        oOrder = .Orders(nOrderIndex)
                        ctl = mlistOrderContols(nOrderIndex)
                        ctl.SetValues(nSelectedStep, oOrder)
                    End If
                End If

                ' Update top data grid
                UpdateCondition(nStep, nCondition, .ConditionSummary, .OrdersSummary(False, 0, Nothing, -1, False), .NextStep)

            End With
        Finally
            mbInit = False
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds mdtTradePlan from the plan. For each step it adds a header row with ConditionNumber
    ''' -1, followed by one row for each condition, numbered from 0 within that step. It then
    ''' selects the first row matching the requested step and condition.
    ''' </summary>
    Private Sub DisplayTradePlan(ByVal oTradePlan As ITradePlan, ByVal sDefaultRoute As String, ByVal nSelectStep As Integer, ByVal nSelectCondition As Integer)
        ' Purpose   : displays the trade plan on the screen with the passed
        '             step and condition selected

        Dim bLocked As Boolean
        Dim nIndex As Integer
        Dim nConditionIndex As Integer
        Dim nStepIndex As Integer = 0
        Dim bStepLocked As Boolean
        Dim nCondition As ITradeCondition
        Dim nStep As ITradeStep

        If oTradePlan Is Nothing Then
            Exit Sub
        End If

        ' If mdtTradePlan has not been created, nothing is shown.
        If mdtTradePlan Is Nothing Then Exit Sub

        mdtTradePlan.Clear()
        moGridTradePlan.ClearRowSelections()


        ' Steps before CurrentStep are locked. For example, when CurrentStep is 2, steps 0 and 1
        ' are locked along with all their conditions.
        For Each nStep In oTradePlan.Steps
            ' If step is before current step then mark style as completed
            bStepLocked = oTradePlan.CurrentStep > nStepIndex

            If nStepIndex > 0 Then
                ' Step 0's header uses a fixed label. Later steps take their text from the plan's
                ' step summary.
                AddTradePlanRow(nStepIndex, -1, moTradePlan.GetStepSummary(nStepIndex), "", -1, bStepLocked)
            Else
                AddTradePlanRow(nStepIndex, -1, TL("Initial Order"), "", -1, bStepLocked)
            End If

            ' Loop for each condition in the step
            For Each nCondition In nStep.Conditions

                ' Record if condition has submitted or filled orders so that
                ' we know if the conditions can still be adjusted.
                If nCondition.SubmittedOrders.Count > 0 Then
                    ' A condition with submitted orders is locked unless it still has adjustable
                    ' orders. A condition with no submitted orders is not locked by this check,
                    ' though the step lock is ORed in below.
                    bLocked = Not nCondition.HasAdjustableOrders
                Else
                    bLocked = False
                End If

                ' Pick up summaries
                AddTradePlanRow(nStepIndex, nConditionIndex, _
                                nCondition.ConditionSummary(), _
                                nCondition.OrdersSummary(False, 0, Nothing, -1, False), _
                                nCondition.NextStep, bLocked Or bStepLocked)
                nConditionIndex += 1

            Next nCondition

            nStepIndex = nStepIndex + 1
            ' Condition numbering restarts at 0 for each step.
            nConditionIndex = 0

        Next nStep

        ' Select and scroll to top trade plan step/condition that needs updating.
        For nIndex = 0 To mdtTradePlan.Rows.Count - 1
            ' If no row matches, nothing is selected, because the selections were cleared above.
            ' Passing -1 as the condition selects the step header.
            If CInt(mdtTradePlan.Rows(nIndex).Item("StepNumber")) = nSelectStep And CInt(mdtTradePlan.Rows(nIndex).Item("ConditionNumber")) = nSelectCondition Then
                moGridTradePlan.SelectRow(nIndex)
                Exit For
            End If
        Next nIndex

    End Sub

    ''' <summary>
    ''' Configures the lower panel for the current selection. A step header disables the virtual and
    ''' stop frames, hides orders and raises a chart refresh. A condition shows either its virtuals
    ''' and stop parameters or its legs and orders, depending on the active tab. With no selection
    ''' nothing changes.
    ''' </summary>
    Private Sub SetupTabs()
        Dim nStep As Integer
        Dim nCondition As Integer
        Dim bLocked As Boolean
        Dim oOrderLegs As Dictionary(Of Integer, IOrderClassInfo)
        Dim oLeg As IOrderClassInfo
        Dim sDictKey As String

        GetCurrentSelections(nStep, nCondition, bLocked)

        ' A step header row is the only case with a step of 0 or more and a condition of -1.
        If nStep > -1 And nCondition = -1 Then
            'select the step option

            fraVirtuals.Enabled = False
            fraStopParams.Enabled = fraVirtuals.Enabled
            mnuAddCondition.Enabled = Not mbLockEditing
            mnuRemoveCondition.Enabled = False

            ShowHideOrders(False)

            cmdOrderAdd.Enabled = False

            RaiseEvent OnRefreshChart()
        ElseIf nCondition > -1 Then
            With moTradePlan.Steps(nStep).Conditions(nCondition)

                ' Show virtuals and stop parameter
                If tabCondition.SelectedTab Is tpVirtual Then
                    'select the condition option
                    'and show condition
                    fraVirtuals.Enabled = Not mbLockEditing
                    fraStopParams.Enabled = fraVirtuals.Enabled

                    tdbVirtuals.SelectedRows.Clear()
                    tdbStopParams.SelectedRows.Clear()

                    'set up the stops
                    sDictKey = nStep & "_" & nCondition

                    ' Reseeds the key when either collection lacks it, such as for a condition
                    ' added after EditTradePlan. Both entries are removed and re-added so that
                    ' they start from fresh base copies together.
                    If Not mcolStopParams.Contains(sDictKey) OrElse Not mcolStopOptions.Contains(sDictKey) Then
                        mcolStopParams.Remove(sDictKey)
                        mcolStopOptions.Remove(sDictKey)
                        mcolStopParams.Add(sDictKey, mdtStopParamsBase.Copy)
                        mcolStopOptions.Add(sDictKey, mdtStopOptionsBase.Copy)
                    End If


                    ' The grid is bound to a new view over this condition's own copy, sorted by
                    ' parameter number, so edits land in that copy. The options view is rebuilt
                    ' here but not bound to a grid.
                    mdtStopParams = mcolStopParams.Item(sDictKey)
                    mdvStopParams = New DataView(mdtStopParams)
                    mdvStopParams.Sort = "[Parameter Num] Asc"

                    mdtStopOptions = mcolStopOptions.Item(sDictKey)
                    mdvStopOptions = New DataView(mdtStopOptions)
                    tdbStopParams.SetDataBinding(mdvStopParams, "", True)

                    ShowVirtualData(moTradePlan.Steps(nStep).Conditions(nCondition), nStep, bLocked)
                Else
                    'select the order option
                    'and show order

                    mcolOrderLegs.Clear()
                    ' Lists the legs expected at this step, showing each one as "Leg " followed by
                    ' the alphabetic form of its LegID.
                    oOrderLegs = moTradePlan.GetExpectedLegs(nStep, Nothing, -1)
                    For Each oLeg In oOrderLegs.Values
                        mcolOrderLegs.Add(oLeg.LegID, String.Format("Leg {0}", CTradePlanUtils.LegIDToAlpha(oLeg.LegID)))
                    Next

                    DisplayOrders(nStep, moTradePlan.Steps(nStep).Conditions(nCondition))
                End If
                ' Passes False, so the type check and next-step update run without rewriting the
                ' grid descriptions.
                ConditionDataChanged(False)

                mnuAddCondition.Enabled = Not mbLockEditing
                mnuRemoveCondition.Enabled = Not mbLockEditing
                ' Add Order is enabled only when editing is allowed, no wizard delegate is set,
                ' and either the template targets risk management or the condition has no orders
                ' yet. Outside risk management, this button therefore adds at most one order to a
                ' condition.
                cmdOrderAdd.Enabled = Not mbLockEditing AndAlso
                                      mdelAddParam Is Nothing AndAlso
                                      (moTradePlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.RiskManagement OrElse
                                       .Orders.Count = 0)


            End With

        End If

    End Sub
    ''' <summary>
    ''' For the selected condition, runs EnsureConditionType and NextStepUpdated and then raises a
    ''' chart refresh. When bUpdateDescription is True it also rewrites the grid rows of that
    ''' condition and of conditions in later steps whose NextStep is 0. With no condition selected
    ''' it exits before the refresh.
    ''' </summary>
    Private Sub ConditionDataChanged(ByVal bUpdateDescription As Boolean)

        Dim nStep As Integer
        Dim nCondition As Integer
        Dim nStepIndex As Integer
        Dim nConditionIndex As Integer
        Dim bLocked As Boolean
        Dim oCondition As ITradeCondition
        Dim oCurrentCondition As ITradeCondition

        If mbInit Then Exit Sub
        mbInit = True

        Try
            ' Get selected step
            GetCurrentSelections(nStep, nCondition, bLocked)

            ' Get selected row
            If nStep < 0 Or nCondition < 0 Then Exit Sub

            ' Record current condition
            oCurrentCondition = moTradePlan.Steps(nStep).Conditions(nCondition)

            With oCurrentCondition

                EnsureConditionType(oCurrentCondition)

                ' Update data grid
                NextStepUpdated(nStep, nCondition, bUpdateDescription)

                ' Set order summary and virtuals summary based on new step
                For nStepIndex = nStep + 1 To moTradePlan.Steps.Count - 1
                    ' Only steps after the selected one are scanned. If step 1 of four steps is
                    ' selected, steps 2 and 3 are checked.
                    For nConditionIndex = 0 To moTradePlan.Steps(nStepIndex).Conditions.Count - 1
                        oCondition = moTradePlan.Steps(nStepIndex).Conditions(nConditionIndex)
                        With oCondition
                            If .NextStep = 0 Then
                                If bUpdateDescription = True Then
                                    UpdateCondition(nStepIndex, nConditionIndex, .ConditionSummary, .OrdersSummary(False, 0, Nothing, -1, False), .NextStep)
                                End If
                            End If

                        End With

                    Next nConditionIndex
                Next nStepIndex

                ' Update current condition
                If bUpdateDescription = True Then
                    UpdateCondition(nStep, nCondition, .ConditionSummary, .OrdersSummary(False, 0, Nothing, -1, False), .NextStep)
                End If

            End With

            ' An early exit skips this refresh, but Finally still resets mbInit.
            RaiseEvent OnRefreshChart()

        Finally
            mbInit = False
        End Try


    End Sub

    ''' <summary>
    ''' Sends the selected order field to the wizard delegate as a seven-element path: three Nothing
    ''' entries, then one-based labels and the field name. For example, step 0, condition 1, order 2
    ''' gives "Step 1", "Condition 2", "Order 3".
    ''' </summary>
    Private Sub AddStrategyWizardOrderParam(ByVal nOrderIndex As Integer, ByVal sField As String)
        Dim sValue() As String
        Dim bLocked As Boolean
        Dim nStep As Integer
        Dim nCondition As Integer

        ' Does nothing when there is no delegate or initialisation is running.
        If mdelAddParam Is Nothing Or mbInit Then Exit Sub

        ' Get selected step
        GetCurrentSelections(nStep, nCondition, bLocked)
        If nStep < 0 Or nCondition < 0 Then Exit Sub

        sValue = New String() {Nothing, Nothing, Nothing, _
                               "Step " & (nStep + 1).ToString, _
                               "Condition " & (nCondition + 1).ToString, _
                               "Order " & (nOrderIndex + 1).ToString, _
                               sField}

        mdelAddParam(sValue, enuFieldType.Order, False, Nothing, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Adds a grid row. Step is always 0, while StepNumber and ConditionNumber carry the indexes
    ''' that every lookup in this code filters on.
    ''' </summary>
    Private Sub AddTradePlanRow(ByVal nStepNumber As Integer, ByVal nConditionNumber As Integer, _
                                ByVal sConditionDesc As String, ByVal sOrderDesc As String, _
                                ByVal nNextStep As Integer, ByVal bLocked As Boolean)
        Dim nNewRow As DataRow

        nNewRow = mdtTradePlan.NewRow
        nNewRow("Step") = 0
        nNewRow("Condition") = sConditionDesc
        nNewRow("OrdersSummary") = sOrderDesc
        nNewRow("Next") = nNextStep
        nNewRow("StepNumber") = nStepNumber
        nNewRow("ConditionNumber") = nConditionNumber
        nNewRow("Locked") = bLocked
        mdtTradePlan.Rows.Add(nNewRow)

    End Sub

    ''' <summary>
    ''' The condition is tested first, because a condition row also carries a step number.
    ''' </summary>
    Private Function CurrentSelectedType() As enuTradePlanSelection
        Dim nStep As Integer
        Dim nCondition As Integer
        Dim bLocked As Boolean

        GetCurrentSelections(nStep, nCondition, bLocked)

        If nCondition > -1 Then
            Return enuTradePlanSelection.enuTradeCondition
        ElseIf nStep > -1 Then
            Return enuTradePlanSelection.enuTradeStep
        Else
            Return enuTradePlanSelection.enuNone
        End If
    End Function

    ''' <summary>
    ''' Returns the Next value of the matching grid row. If no row matches, the function returns the
    ''' Integer default of 0, which is also a valid step index.
    ''' </summary>
    Private Function NextStep(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer) As Integer
        Dim oDV As DataView

        oDV = New DataView(mdtTradePlan)
        ' The filter is built from integers, for example "[StepNumber] = 2 AND [ConditionNumber] =
        ' 0".
        oDV.RowFilter = "[StepNumber] = " & nStepIndex & " AND [ConditionNumber] = " & nConditionIndex
        If oDV.Count > 0 Then
            NextStep = CInt(oDV.Item(0)("Next"))
        End If

        oDV.Dispose()
        oDV = Nothing
    End Function

    ''' <summary>
    ''' Changes a step header's text only when it differs, ignoring case, and refreshes the grid
    ''' only in that case. Unlike the private UpdateCondition, it does not accept changes.
    ''' </summary>
    Private Sub UpdateStep(ByVal nStepIndex As Integer, ByVal sDescription As String)
        Dim bUpdate As Boolean
        Dim oDV As DataView

        oDV = New DataView(mdtTradePlan)
        oDV.RowFilter = "[StepNumber] = " & nStepIndex & " And [ConditionNumber] = -1"
        If oDV.Count > 0 Then
            If StrComp(CStr(oDV.Item(0)("Condition")), sDescription, CompareMethod.Text) <> 0 Then
                oDV.Item(0)("Condition") = sDescription
                bUpdate = True
            End If
        End If

        oDV.Dispose()
        oDV = Nothing

        If bUpdate = True Then
            tdbTPView.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Writes the three cells of the matching row, then calls AcceptChanges on the whole table,
    ''' which marks every pending row change as accepted. If no row matches, nothing changes.
    ''' </summary>
    Private Sub UpdateCondition(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal sVirtualDesc As String, ByVal sOrderDesc As String, ByVal nNextStep As Integer)
        Dim oDV As DataView

        oDV = New DataView(mdtTradePlan)
        oDV.RowFilter = "[StepNumber] = " & nStepIndex & " And [ConditionNumber] = " & nConditionIndex
        If oDV.Count > 0 Then
            oDV.Item(0)("Condition") = sVirtualDesc
            oDV.Item(0)("OrdersSummary") = sOrderDesc
            oDV.Item(0)("Next") = nNextStep
            mdtTradePlan.AcceptChanges()
        End If

        oDV.Dispose()
        oDV = Nothing
    End Sub


    ''' <summary>
    ''' Passes the selected step to AddTradeStep, or -1 when nothing is selected. Only exceptions
    ''' for which FilterNativeException returns True are caught and logged, with sNativeErrorReport
    ''' appended to the stack trace; all others propagate.
    ''' </summary>
    Private Sub InsertTradeStep(ByVal sender As Object, ByVal e As EventArgs)
        Dim sNativeErrorReport As String = String.Empty
        Try
            Dim bLocked As Boolean
            Dim nConditionIndex As Integer
            Dim nStepIndex As Integer

            GetCurrentSelections(nStepIndex, nConditionIndex, bLocked)

            AddTradeStep(nStepIndex)

        Catch ex As Exception When FilterNativeException(
                                       DravoNo.modOTError.GetExceptionPointers(),
                                       sNativeErrorReport)
            LogError(ex, Err.Number, Err.Description,
                            ex.StackTrace & vbCrLf & vbCrLf &
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf &
                            sNativeErrorReport, True)

        End Try
    End Sub

    ''' <summary>
    ''' Selecting a condition row still yields its step, so removing from a condition row removes
    ''' the whole step. The lock check uses that row's Locked value.
    ''' </summary>
    Private Sub DeleteTradeStep(ByVal sender As Object, ByVal e As EventArgs)
        Dim sNativeErrorReport As String = String.Empty
        Try
            Dim bLocked As Boolean
            Dim nConditionIndex As Integer
            Dim nStepIndex As Integer

            GetCurrentSelections(nStepIndex, nConditionIndex, bLocked)

            If nStepIndex < 0 Then
                MsgBox(TL("Please select a step to remove before trying to remove a step."), MsgBoxStyle.Information, TL("No Step Selected"))
                Exit Sub
            End If

            If bLocked = True Then
                MsgBox(TL("The selected step is locked due to an order being submitted or filled within in it."), MsgBoxStyle.Information, TL("Selected Step Locked"))
                Exit Sub
            End If

            RemoveTradeStep(nStepIndex)

        Catch ex As Exception When FilterNativeException(
                               DravoNo.modOTError.GetExceptionPointers(),
                               sNativeErrorReport)
            LogError(ex, Err.Number, Err.Description,
                    ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf &
                    sNativeErrorReport, True)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the plan from the selected step unless that step is completed. Steps are checked by
    ''' index, and any row of the step, header or condition, selects it.
    ''' </summary>
    Private Sub StartTradeStep(ByVal sender As Object, ByVal e As EventArgs)
        Dim sNativeErrorReport As String = String.Empty
        Try
            Dim bLocked As Boolean
            Dim nConditionIndex As Integer
            Dim nStepIndex As Integer

            GetCurrentSelections(nStepIndex, nConditionIndex, bLocked)

            If nStepIndex < 0 Then
                MsgBox(TL("Please select a step to start from."), MsgBoxStyle.Information, TL("No Step Selected"))
                Exit Sub
            End If

            ' Prevent user from starting at a completed step.
            If moTradePlan.Steps(nStepIndex).Completed Then
                MsgBox(TL("You cannot start from this step as it has already completed or been used."), MsgBoxStyle.Information, TL("Invalid Start Step"))
                Exit Sub
            End If

            ' CurrentStep is set before the redisplay, so DisplayTradePlan locks every earlier
            ' step and reselects the same row.
            moTradePlan.CurrentStep = nStepIndex
            DisplayTradePlan(moTradePlan, moOrderSupport.DefaultRoute, nStepIndex, nConditionIndex)

        Catch ex As Exception When FilterNativeException(
                              DravoNo.modOTError.GetExceptionPointers(),
                              sNativeErrorReport)
            LogError(ex, Err.Number, Err.Description,
                   ex.StackTrace & vbCrLf & vbCrLf &
                   "NATIVE EXCEPTION INFO/STACK:" & vbCrLf &
                   sNativeErrorReport, True)
        End Try
    End Sub

End Class
