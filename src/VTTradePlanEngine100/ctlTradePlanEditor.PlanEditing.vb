' Implements the editing actions of the trade plan editor: adding and removing steps, conditions
' and orders, and moving stop (virtual) settings between the plan's conditions and the form.
' Structural edits change moTradePlan, keep the NextStep references of the remaining conditions in
' line with the new step positions, then call DisplayTradePlan and ConditionDataChanged. Stop
' settings pass through the mdvStopParams and mdvStopOptions views, which are filtered by stop
' name. SetVirtualParameters copies a condition into those rows, ShowVirtualParameters copies the
' rows into the controls, and UpdateStopData and GetVirtualParameters write back the other way.
' The mbInit flag stops UpdateStopData and UpdateOrderData from writing back while the form is
' being filled.
Imports DravoNo
Imports VTUtility100
Imports EvveRen
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports VTVBA100
Imports VTProcess100

Partial Public Class ctlTradePlanEditor
    Inherits ctlBase

    ''' <summary>
    ''' Adds a confirmation condition to the selected step, prepares stop settings for it and
    ''' redisplays the plan with the new condition selected.
    ''' </summary>
    Private Sub AddCondition(sender As System.Object, e As System.EventArgs)
        Dim sStage As String = String.Empty
        Try
            'Add a new condition to the current step.

            Dim oStep As ITradeStep
            Dim oCondition As ITradeCondition
            Dim bLocked As Boolean
            Dim nStepIndex As Integer
            Dim nConditionIndex As Integer

            ' GetCurrentSelections fills the step and condition indices and the lock flag through
            ' its arguments. A negative step index means no step is selected.
            GetCurrentSelections(nStepIndex, nConditionIndex, bLocked)
            If nStepIndex >= 0 Then
                If bLocked Then
                    'This condition has been submitted, or filled, so it cannot be altered
                    MsgBox(TL("You cannot add a condition to this trade step as it already has completed."), MsgBoxStyle.Information, TL("Step Completed"))
                    Exit Sub
                End If

                oStep = moTradePlan.Steps(nStepIndex)
                oCondition = New CTradeCondition
                oCondition.ConditionType = ITradeCondition.enuConditionType.enuConfirmation
                ' A condition added to step 0 points on to step 1. Conditions in any other step
                ' start with NextStep 0, which the step renumbering code leaves untouched.
                If nStepIndex = 0 Then
                    oCondition.NextStep = 1
                Else
                    oCondition.NextStep = 0
                End If
                oStep.Conditions.Add(oCondition)

                'Add a backup of the stops dataview
                Dim sStopParamKey As String
                ' The key is "step_condition". For example, the third condition of step 2 gives
                ' "2_2". The new condition is always the last one, hence Count - 1.
                sStopParamKey = CStr(nStepIndex) & "_" & CStr(oStep.Conditions.Count - 1)
                ' An existing entry under this key is kept. Only a missing key gets fresh copies
                ' of the base stop parameter and option tables.
                If Not mcolStopParams.Contains(sStopParamKey) Then
                    mcolStopParams.Add(sStopParamKey, mdtStopParamsBase.Copy)
                    mcolStopOptions.Add(sStopParamKey, mdtStopOptionsBase.Copy)
                End If

                'Show the updated plan
                DisplayTradePlan(moTradePlan, moOrderSupport.DefaultRoute, nStepIndex, oStep.Conditions.Count - 1)

                'Flag data as changed
                ConditionDataChanged(True)
            Else
                MsgBox(TL("Please selected a step to add the condition under before trying to add a condition."), MsgBoxStyle.Information, TL("No Step Selected"))
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStage)
            ' The filter records native exception details in sStage, and those details are
            ' appended to the logged stack trace.
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStage, True)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected condition from its step. This only works when the tree selection is a
    ''' condition that is not locked.
    ''' </summary>
    Private Sub RemoveCondition(sender As System.Object, e As System.EventArgs)
        Dim sStage As String = String.Empty
        Try
            'Remove the current condition from the current step
            If CurrentSelectedType() = enuTradePlanSelection.enuTradeCondition Then
                Dim oStep As ITradeStep
                Dim oCondition As ITradeCondition
                Dim bLocked As Boolean
                Dim nStepIndex As Integer
                Dim nConditionIndex As Integer

                GetCurrentSelections(nStepIndex, nConditionIndex, bLocked)
                If bLocked Then
                    'This condition has been submitted, or filled, so it cannot be altered
                    MsgBox(TL("The current condition cannot be edited due to an order in it being submitted or filled."), MsgBoxStyle.Information, TL("Condition Locked"))
                    Exit Sub
                End If

                oStep = moTradePlan.Steps(nStepIndex)
                ' The condition is fetched by index and then removed by reference, so the indices
                ' of the conditions after it shift down by one.
                oCondition = oStep.Conditions.Item(nConditionIndex)

                'Remove the condition from the step
                oStep.Conditions.Remove(oCondition)

                'Show the updated plan
                If nConditionIndex > 0 Then
                    'Show the plan with the condition above the one we just removed.
                    DisplayTradePlan(moTradePlan, moOrderSupport.DefaultRoute, nStepIndex, nConditionIndex - 1)

                    'Flag data as changed
                    ConditionDataChanged(True)
                Else
                    'We removed the first condition, just redisplay the plan
                    DisplayTradePlan(moTradePlan, moOrderSupport.DefaultRoute, nStepIndex, -1)
                End If

            Else
                ' Reached when the selection is a step or nothing at all, as reported by
                ' CurrentSelectedType.
                MsgBox(TL("Please select the condition you want to remove from the plan view before trying to remove a condition."), MsgBoxStyle.Information, TL("No Condition Selected"))
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStage)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStage, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new step that holds one confirmation condition with one order. It is placed
    ''' directly after nSelectedStep, or at the front when nSelectedStep is negative. For example, a
    ''' selected step of 2 gives an insert index of 3, and a selected step of -1 gives 0.
    ''' </summary>
    Private Sub AddTradeStep(ByVal nSelectedStep As Integer)
        'Add a new trade step after the current trade step

        Dim nInsertIndex As Integer
        If nSelectedStep < 0 Then
            'Insert at first position
            nInsertIndex = 0
        Else
            'Insert after current selection
            nInsertIndex = nSelectedStep + 1
        End If

        ' nIndex runs over the steps that follow the insert. oCondition is the new step's only
        ' condition, and it receives the first order below.
        Dim nIndex As Integer
        Dim oStep As ITradeStep
        Dim oCondition As ITradeCondition
        'Create a new trade step with one condition and one order
        oStep = New CTradeStep
        oCondition = New CTradeCondition
        oCondition.ConditionType = ITradeCondition.enuConditionType.enuConfirmation
        ' As in AddCondition, a condition created at position 0 points on to step 1, and any other
        ' new condition starts at 0.
        If nSelectedStep < 0 Then
            oCondition.NextStep = 1
        Else
            oCondition.NextStep = 0
        End If
        oStep.Conditions.Add(oCondition)

        Dim sStopParamKey As String
        ' The stop settings key is built from the insert index before the step is placed into the
        ' plan. For example, inserting at position 3 gives "3_0".
        sStopParamKey = CStr(nInsertIndex) & "_" & CStr(oStep.Conditions.Count - 1)
        If Not mcolStopParams.Contains(sStopParamKey) Then
            mcolStopParams.Add(sStopParamKey, mdtStopParamsBase.Copy)
            mcolStopOptions.Add(sStopParamKey, mdtStopOptionsBase.Copy)
        End If

        'Add the new step into the plan
        If nSelectedStep < 0 Then
            ' With no selection the plan's AddTradeStep is used instead of InsertTradeStep.
            moTradePlan.AddTradeStep(oStep)
        Else
            moTradePlan.InsertTradeStep(nInsertIndex, oStep)
        End If

        'Renumber the remainder of the plan
        For nIndex = nInsertIndex + 1 To moTradePlan.Steps.Count - 1
            'Renumber all of the steps after the insert
            For Each oStepCondition In moTradePlan.Steps(nIndex).Conditions
                ' Every non-zero NextStep in the steps after the insert moves up by one. For
                ' example, a condition pointing to step 4 now points to step 5. NextStep 0 is
                ' never shifted.
                If oStepCondition.NextStep <> 0 Then oStepCondition.NextStep += 1
            Next
        Next

        'Add an order to the first condition
        AddOrderToCondition(oCondition, nInsertIndex)

        'Show the updated plan
        DisplayTradePlan(moTradePlan, moOrderSupport.DefaultRoute, nSelectedStep + 1, 0)  'being presented with option is first condition (i.e. initialized condition)

        'Flag data as changed
        ConditionDataChanged(True)
    End Sub

    ''' <summary>
    ''' Removes the step at nStepIndex, shifts the remaining NextStep references down and redisplays
    ''' the plan at the same position, or at the step before it when the last step was removed.
    ''' </summary>
    Private Sub RemoveTradeStep(ByVal nStepIndex As Integer)
        Dim nIndex As Integer
        Dim oCondition As ITradeCondition

        'Remove trade step
        moTradePlan.RemoveTradeStep(nStepIndex)

        'Renumber the remainder of the plan
        For nIndex = nStepIndex To moTradePlan.Steps.Count - 1
            'Renumber all of the steps that still exist
            For Each oCondition In moTradePlan.Steps(nIndex).Conditions
                ' The steps from nStepIndex on are the ones that have just moved up one place, and
                ' their non-zero targets drop by one. For example, after removing step 2, a
                ' condition that pointed to step 4 now points to step 3. NextStep 0 stays as it
                ' is.
                If oCondition.NextStep <> 0 Then oCondition.NextStep -= 1
            Next
        Next

        'Show the updated plan
        If moTradePlan.Steps.Count > nStepIndex Then
            ' Steps remain at the removed index, so the step that took its place is shown.
            ' Otherwise the new last step (nStepIndex - 1) is shown, which is -1 when the plan is
            ' now empty.
            DisplayTradePlan(moTradePlan, moOrderSupport.DefaultRoute, nStepIndex, -1)    'the -1 shows us the default condition (i.e. first condition)
        Else
            DisplayTradePlan(moTradePlan, moOrderSupport.DefaultRoute, nStepIndex - 1, -1)
        End If
    End Sub

    ''' <summary>
    ''' Reads the target step chosen for a condition, stores it in the plan and refreshes the tree.
    ''' The tree text of the condition is refreshed only when bUpdateDescription is set, and the
    ''' target step's summary is refreshed as well.
    ''' </summary>
    Private Sub NextStepUpdated(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal bUpdateDescription As Boolean)
        Dim nNextStep As Integer
        Dim oStep As ITradeStep
        Dim oCondition As ITradeCondition

        ' Both indices must be valid. A negative value means no step or no condition is selected,
        ' and nothing happens.
        If nStepIndex >= 0 And nConditionIndex >= 0 Then
            'Get the step that this condition points to
            nNextStep = NextStep(nStepIndex, nConditionIndex)

            'Store this setting in the plan
            moTradePlan.UpdateNextStep(nStepIndex, nConditionIndex, nNextStep)

            'Get a reference to the related condition summary
            oStep = moTradePlan.Steps(nStepIndex)
            oCondition = oStep.Conditions(nConditionIndex)

            If bUpdateDescription Then
                'Update tree with new condition summary and next step references
                UpdateCondition(nStepIndex, nConditionIndex, oCondition.ConditionSummary(), oCondition.OrdersSummary(False, 0, Nothing, -1, False), oCondition.NextStep)
            End If

            'Update the step that each condition points to
            If nNextStep > 0 And nNextStep <= moTradePlan.Steps.Count - 1 Then
                ' Only targets from 1 to the last step index get a refreshed summary. A target of
                ' 0, or one past the end of the plan, is skipped.
                oStep = moTradePlan.Steps.Item(nNextStep)
                UpdateStep(nNextStep, moTradePlan.GetStepSummary(nNextStep))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the stop option controls and the parameter grid back into the selected condition's
    ''' stop. When the selected virtual row is not enabled, the method only reloads the parameter
    ''' display for that row.
    ''' </summary>
    Private Sub UpdateStopData()
        'Update the current trade condition with the parameter settings for the stop

        If moTradePlan Is Nothing Then Exit Sub
        ' mbInit is set while the form is being filled from the data, including the
        ' ShowVirtualParameters call below. While it is set, any handler that calls back into this
        ' method returns early instead of writing partly loaded control values into the plan.
        If mbInit Then Exit Sub

        Dim bRowVirtualEnabled As Boolean
        Dim bLocked As Boolean
        Dim nIndex As Integer
        Dim nSelectedVirtual As Integer
        Dim nStepIndex As Integer
        Dim nConditionIndex As Integer
        Dim oStep As ITradeStep
        Dim oCondition As ITradeCondition
        Dim sVirtualCondition As String
        Dim oStop As CStopBase

        If tdbVirtuals.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        nSelectedVirtual = tdbVirtuals.SelectedRows(0)
        ' The selected grid row may lie past the end of the view, for example after the rows have
        ' been refiltered. In that case the method stops.
        If nSelectedVirtual >= mdvVirtuals.Count Then Exit Sub
        bRowVirtualEnabled = CBool(mdvVirtuals(nSelectedVirtual)("Enabled"))
        sVirtualCondition = CStr(mdvVirtuals(nSelectedVirtual)("Condition"))

        ' mdvStopOptions is already filtered to the displayed stop's name, so row 0 is the options
        ' row for that stop. The radio buttons form one group, so at most one Case matches.
        If mdvStopOptions.Count > 0 Then
            Select Case True
                Case Me.optEntryHighLow.Checked 'INSStops.enuEntryCalcOptions.enuUseHighLow
                    mdvStopOptions(0)("EntryCalcOption") = INSStops.enuEntryCalcOptions.enuUseHighLow
                Case Me.optEntryClose.Checked 'INSStops.enuEntryCalcOptions.enuUseClose
                    mdvStopOptions(0)("EntryCalcOption") = INSStops.enuEntryCalcOptions.enuUseClose
                Case Me.optEntryEntry.Checked 'INSStops.enuEntryCalcOptions.enuUseEntry
                    mdvStopOptions(0)("EntryCalcOption") = INSStops.enuEntryCalcOptions.enuUseEntry
                Case Me.optEntryOpen.Checked 'INSStops.enuEntryCalcOptions.enuUseOpen
                    mdvStopOptions(0)("EntryCalcOption") = INSStops.enuEntryCalcOptions.enuUseOpen
            End Select
            mdvStopOptions(0)("UseClose") = optClosePrice.Checked
            mdvStopOptions(0)("UseThreshold") = optUseThreshold.Checked
            mdvStopOptions(0)("TestTick") = optTestTick.Checked
            mdvStopOptions(0)("InSession") = chkTestStopInSession.Checked
            ' StopUnit is stored one above the combo index. For example, index 0 is stored as unit
            ' 1, and ShowVirtualParameters subtracts 1 to go back.
            mdvStopOptions(0)("StopUnit") = cmbVirtualUnits.SelectedIndex + 1
        End If

        GetCurrentSelections(nStepIndex, nConditionIndex, bLocked)
        ' The option row above is updated even when no condition is selected. Only the write into
        ' the plan needs a selected step and condition.
        If nStepIndex < 0 Or nConditionIndex < 0 Then Exit Sub
        oStep = moTradePlan.Steps(nStepIndex)
        oCondition = oStep.Conditions(nConditionIndex)

        If bRowVirtualEnabled Then

            If oCondition.Stop IsNot Nothing Then
                If oCondition.Stop.Compiled Then
                    'Get a reference to the underlying stop
                    oStop = oCondition.Stop
                    'Go through the parameters and set the bits on the stop
                    For nIndex = 0 To mdvStopParams.Count - 1
                        ' Parameters are copied by position, so the filtered rows must be in the
                        ' stop's parameter order.
                        oStop.ParameterValue(nIndex) = CType(mdvStopParams(nIndex)("Value"), Single)
                    Next nIndex

                    'Set the stop options
                    oStop.EntryCalcOption = CType(mdvStopOptions(0)("EntryCalcOption"), INSStops.enuEntryCalcOptions)
                    oStop.UseClosePrice = optClosePrice.Checked
                    oStop.Unit = CType(cmbVirtualUnits.SelectedIndex + 1, enuPriceUnit)

                    'Set option to always be active
                    oCondition.StopAlwaysActive = Not optUseThreshold.Checked

                    'Set stop test option
                    oCondition.SimBasedTesting = optTestBar.Checked

                    oCondition.TestStopDuringTradingSession = chkTestStopInSession.Checked

                    'Pass the updated stop object back to the condition
                    oCondition.Stop = oStop
                End If
            End If

            'OMNI changes
            If oCondition.VirtualType = ITradeCondition.enuVirtualType.enuVBA Then
                ' For script-based virtuals, only the rule text held in the options row is stored.
                ' This happens even when the stop is missing or not compiled.
                oCondition.VBARule = CStr(mdvStopOptions(0)("VBARule"))
            End If

            'Flag data as changed
            ConditionDataChanged(True)

        Else
            'We are just initing the grid
            mbInit = True
            Try
                ' The Finally block clears mbInit even if the display call throws, so later edits
                ' are not blocked.
                ShowVirtualParameters(oCondition, sVirtualCondition)
            Finally
                mbInit = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Marks the grid row that matches the condition's virtual as the only enabled row and selects
    ''' it. It then loads that row's settings and enables each stop control when its requirements
    ''' are met.
    ''' </summary>
    Private Sub ShowVirtualData(ByVal oCondition As ITradeCondition, ByVal nStep As Integer, ByVal bLocked As Boolean)
        Dim oDV As DataView
        Dim nUnderlyerLegID As Integer
        Dim nIndex As Integer

        Dim sDisplayCondition As String = Nothing

        nUnderlyerLegID = moTradePlan.UnderlyerLegID()
        oDV = New DataView(mdtVirtuals)
        fraVirtuals.Enabled = Not mbLockEditing
        fraStopParams.Enabled = fraVirtuals.Enabled

        'Uncheck all stops
        oDV.RowFilter = "[Enabled] = True"
        ' The view only shows enabled rows, so clearing Enabled drops the row from the view. Row 0
        ' is always the next one to clear, and the loop ends when the view is empty.
        Do While oDV.Count > 0
            oDV(0)("Enabled") = False
        Loop

        ' Only observation and virtual conditions get a named row. A standard stop uses its stop
        ' name, and any other virtual type uses "OmniScript".
        If (oCondition.ConditionType = ITradeCondition.enuConditionType.enuObservation) Or (oCondition.ConditionType = ITradeCondition.enuConditionType.enuVirtual) Then

            If oCondition.VirtualType = ITradeCondition.enuVirtualType.enuStandardStop Then
                sDisplayCondition = oCondition.StopInfo.sName
            Else
                sDisplayCondition = "OmniScript"
            End If
        End If

        If sDisplayCondition IsNot Nothing Then
            ' SQLFixup escapes the name for use in the quoted RowFilter literal.
            oDV.RowFilter = "[Condition] = '" & VTLoadSave100.modGeneral.SQLFixup(sDisplayCondition) & "'"
            ' If no row has that name, AddVirtualCondition is called. The second Count check means
            ' a row is enabled only if one now matches.
            If oDV.Count <= 0 Then AddVirtualCondition(sDisplayCondition)
            If oDV.Count > 0 Then oDV(0)("Enabled") = True

            'select
            For nIndex = 0 To mdvVirtuals.Count - 1
                If CBool(mdvVirtuals(nIndex)("Enabled")) Then
                    moGridVirtuals.SelectRow(nIndex)
                    Exit For
                End If
            Next
        Else
            moGridVirtuals.ClearRowSelections()
            moGridVirtuals.UpdateRowSelections(True)
            ' With no virtual, the grid selection is cleared and the "No Condition" row supplies
            ' the default values that are shown.
            sDisplayCondition = "No Condition"
        End If

        'Set the parameters from the condition into the data view
        SetVirtualParameters(oCondition, nStep)

        'Show the parameters values for the selected stop
        ShowVirtualParameters(oCondition, sDisplayCondition)

        'Setup each control
        tdbVirtuals.Enabled = Not bLocked
        tdbStopParams.Enabled = Not bLocked
        ' Each stop option control needs a compiled stop, an unlocked condition and no
        ' mdelAddParam. The adjust and threshold frames also need CalcOptionUsed or
        ' ActiveOptionUsed.
        fraAdjustEntryStop.Enabled = (Not oCondition.Stop Is Nothing) AndAlso oCondition.Stop.Compiled AndAlso (Not bLocked) AndAlso (mdelAddParam Is Nothing)
        fraAdjustStop.Enabled = (Not oCondition.Stop Is Nothing) AndAlso oCondition.Stop.Compiled AndAlso oCondition.Stop.CalcOptionUsed AndAlso (Not bLocked) AndAlso (mdelAddParam Is Nothing)
        fraThresholdStop.Enabled = (Not oCondition.Stop Is Nothing) AndAlso oCondition.Stop.Compiled AndAlso oCondition.Stop.ActiveOptionUsed AndAlso (Not bLocked) AndAlso (mdelAddParam Is Nothing)
        fraTestStop.Enabled = (Not oCondition.Stop Is Nothing) AndAlso oCondition.Stop.Compiled AndAlso (Not bLocked) AndAlso (mdelAddParam Is Nothing)
        cmbVirtualUnits.Enabled = (Not oCondition.Stop Is Nothing) AndAlso oCondition.Stop.Compiled AndAlso (Not bLocked) AndAlso (mdelAddParam Is Nothing)
        ' The broker stop checkbox also needs an underlyer leg ID of 0 or more and a price-based
        ' stop.
        chkVirtualBrokerStop.Enabled = nUnderlyerLegID >= 0 AndAlso (Not oCondition.Stop Is Nothing) AndAlso oCondition.Stop.Compiled AndAlso oCondition.Stop.PriceBased AndAlso (Not bLocked) AndAlso (mdelAddParam Is Nothing)
        cmdVirtualDefaults.Enabled = (Not oCondition.Stop Is Nothing) AndAlso oCondition.Stop.Compiled AndAlso (Not bLocked) AndAlso (mdelAddParam Is Nothing)

    End Sub

    ''' <summary>
    ''' Writes the parameter and option rows stored for the condition's stop back into that stop.
    ''' This is the reverse of SetVirtualParameters. A condition without a stop only refilters the
    ''' views to "No Condition".
    ''' </summary>
    Private Sub GetVirtualParameters(ByVal oCondition As ITradeCondition)
        'Pick up the current parameter values and option settings
        Dim nIndex As Integer
        Dim oStop As CStopBase = Nothing
        Dim sStopName As String

        If oCondition.Stop IsNot Nothing Then
            oStop = oCondition.Stop
            sStopName = oStop.Name
        Else
            'Get the default values for "No Condition"
            sStopName = "No Condition"
        End If

        mdvStopParams.RowFilter = "[StopName] = '" & VTLoadSave100.modGeneral.SQLFixup(sStopName) & "'"
        mdvStopOptions.RowFilter = "[StopName] = '" & VTLoadSave100.modGeneral.SQLFixup(sStopName) & "'"

        If oStop IsNot Nothing Then
            If mdvStopParams.Count > 0 Then
                'Go through the parameters and set the bits on the stop
                For nIndex = 0 To oStop.NumParameters - 1
                    oStop.ParameterValue(nIndex) = CType(mdvStopParams(nIndex)("Value"), Single)
                Next nIndex
                'Set the stop options
                oStop.EntryCalcOption = CType(mdvStopOptions(0)("EntryCalcOption"), INSStops.enuEntryCalcOptions)
                oStop.UseClosePrice = CBool(mdvStopOptions(0)("UseClose"))
                oStop.Unit = CType(mdvStopOptions(0)("StopUnit"), enuPriceUnit)

                'Always active?
                oCondition.StopAlwaysActive = Not CBool(mdvStopOptions(0)("UseThreshold"))

                'Test stop?
                oCondition.SimBasedTesting = Not CBool(mdvStopOptions(0)("TestTick"))

                oCondition.TestStopDuringTradingSession = CBool(mdvStopOptions(0)("InSession"))

                oCondition.Stop = oStop
            End If
        End If

    End Sub

    ''' <summary>
    ''' Filters the parameter and option views to the condition's virtual: its stop name,
    ''' "OmniScript" or "No Condition". It then fills those rows from a compiled standard stop, or
    ''' fills in the rule text for a script virtual.
    ''' </summary>
    Private Sub SetVirtualParameters(ByVal oCondition As ITradeCondition, ByVal nStep As Integer)
        Dim nIndex As Integer
        Dim sStopName As String

        If oCondition.VirtualType = ITradeCondition.enuVirtualType.enuStandardStop Then
            sStopName = oCondition.StopInfo.sName
        ElseIf oCondition.VirtualType = ITradeCondition.enuVirtualType.enuVBA Then
            sStopName = "OmniScript"
        Else
            'Get the default values for "No Condition"
            sStopName = "No Condition"
        End If

        mdvStopParams.RowFilter = "[StopName] = '" & VTLoadSave100.modGeneral.SQLFixup(sStopName) & "'"
        mdvStopOptions.RowFilter = "[StopName] = '" & VTLoadSave100.modGeneral.SQLFixup(sStopName) & "'"

        If mdvStopOptions.Count > 0 Then
            If oCondition.VirtualType = ITradeCondition.enuVirtualType.enuStandardStop Then
                'Display the current parameter values
                If oCondition.Stop IsNot Nothing Then
                    If oCondition.Stop.Compiled Then
                        If mdvStopParams.Count > 0 Then
                            For nIndex = 0 To oCondition.Stop.NumParameters - 1
                                mdvStopParams(nIndex)("Value") = oCondition.Stop.ParameterValue(nIndex)
                                ' AcceptChanges on mdtStopParams runs after each value is written,
                                ' so the copied values are not left pending as row changes.
                                mdtStopParams.AcceptChanges()
                            Next
                        End If
                        'special handling for cases where stop calculation does not depend on an underlying position or trade price
                        If moTradePlan.TemplateTarget <> ITradePlanTemplate.enuTemplateTarget.DerivativeTrade AndAlso moTradePlan.UnderlyerLegID() < 0 AndAlso oCondition.Stop.EntryCalcOption = INSStops.enuEntryCalcOptions.enuUseEntry Then oCondition.Stop.EntryCalcOption = INSStops.enuEntryCalcOptions.enuUseHighLow
                        'special handling for cases where stop calculation is not based on price
                        If oCondition.Stop.PositionBased Then oCondition.Stop.EntryCalcOption = INSStops.enuEntryCalcOptions.enuUseEntry

                        mdvStopOptions(0)("EntryCalcOption") = oCondition.Stop.EntryCalcOption
                        mdvStopOptions(0)("UseClose") = oCondition.Stop.UseClosePrice
                        ' These rows hold the inverted form of the condition flags, matching what
                        ' GetVirtualParameters and UpdateStopData read back.
                        mdvStopOptions(0)("UseThreshold") = Not oCondition.StopAlwaysActive
                        mdvStopOptions(0)("TestTick") = Not oCondition.SimBasedTesting
                        mdvStopOptions(0)("InSession") = oCondition.TestStopDuringTradingSession
                        mdvStopOptions(0)("StopUnit") = oCondition.Stop.Unit
                    End If
                End If
            End If

            If oCondition.VirtualType = ITradeCondition.enuVirtualType.enuVBA Then
                If oCondition.VBARule IsNot Nothing Then
                    mdvStopOptions(0)("VBARule") = oCondition.VBARule
                Else
                    'set to default text for new condition
                    mdvStopOptions(0)("VBARule") = ""
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Loads the option row for sCondition into the controls. For a standard stop these are the
    ''' parameter frame and its option buttons. For "OmniScript" it is the script editor, shown with
    ''' its rule text. With no option row, only the parameter frame is made visible.
    ''' </summary>
    Private Sub ShowVirtualParameters(ByVal oCondition As ITradeCondition, ByVal sCondition As String)
        Dim nUnderlyerLegID As Integer = moTradePlan.UnderlyerLegID()

        mdvStopParams.RowFilter = "[StopName] = '" & VTLoadSave100.modGeneral.SQLFixup(sCondition) & "'"
        mdvStopOptions.RowFilter = "[StopName] = '" & VTLoadSave100.modGeneral.SQLFixup(sCondition) & "'"

        If mdvStopOptions.Count > 0 Then
            ' The name is compared without regard to case, so any casing of "OmniScript" selects
            ' the script editor.
            If StrComp(sCondition, "OmniScript", CompareMethod.Text) <> 0 Then
                fraStopParams.Visible = True
                fraVBAEditor.Visible = False
                Select Case CInt(mdvStopOptions(0)("EntryCalcOption"))
                    Case INSStops.enuEntryCalcOptions.enuUseHighLow
                        optEntryHighLow.Checked = True
                    Case INSStops.enuEntryCalcOptions.enuUseClose
                        optEntryClose.Checked = True
                    Case INSStops.enuEntryCalcOptions.enuUseEntry
                        optEntryEntry.Checked = True
                    Case INSStops.enuEntryCalcOptions.enuUseOpen
                        optEntryOpen.Checked = True
                End Select

                ' When the condition has no stop, the entry option buttons are disabled. When the
                ' stop is position-based, they are disabled as well. Using entry price also needs
                ' an underlyer leg or a derivative-trade template.
                optEntryClose.Enabled = Not (oCondition.Stop Is Nothing) AndAlso Not (oCondition.Stop.PositionBased)
                optEntryEntry.Enabled = Not (oCondition.Stop Is Nothing) AndAlso Not (oCondition.Stop.PositionBased) AndAlso (nUnderlyerLegID >= 0 OrElse moTradePlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.DerivativeTrade)
                optEntryHighLow.Enabled = Not (oCondition.Stop Is Nothing) AndAlso Not (oCondition.Stop.PositionBased)
                optEntryOpen.Enabled = Not (oCondition.Stop Is Nothing) AndAlso Not (oCondition.Stop.PositionBased)

                optClosePrice.Checked = CBool(mdvStopOptions(0)("UseClose"))
                ' Each pair of buttons is set as opposites: close vs high/low, threshold vs
                ' ignore, tick vs bar. This keeps each pair consistent with the single flag stored
                ' in the row.
                optHighLowPrice.Checked = Not optClosePrice.Checked
                optUseThreshold.Checked = CBool(mdvStopOptions(0)("UseThreshold"))
                optTestTick.Checked = CBool(mdvStopOptions(0)("TestTick"))
                chkTestStopInSession.Checked = CBool(mdvStopOptions(0)("InSession"))

                'set thresold options
                optIgnoreThreshold.Checked = Not optUseThreshold.Checked

                'set sim testing options
                optTestBar.Checked = Not optTestTick.Checked

                cmbVirtualUnits.SelectedIndex = CInt(mdvStopOptions(0)("StopUnit")) - 1
                ' The broker stop checkbox is not read from the row. HasVirtualDependent works it
                ' out from the condition, the underlyer leg and the row's StopLossType flag.
                chkVirtualBrokerStop.Checked = COrderUtils.HasVirtualDependent(oCondition, nUnderlyerLegID, CBool(mdvStopOptions(0)("StopLossType")))
            ElseIf StrComp(sCondition, "OmniScript", CompareMethod.Text) = 0 Then
                fraStopParams.Visible = False
                fraVBAEditor.Visible = True
                moTextEditorControl.Refresh()
                moTextEditorControl.Text = CStr(mdvStopOptions(0)("VBARule"))
            End If
        Else
            fraStopParams.Visible = True
            fraVBAEditor.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows either the order panel or the "no orders" label, never both.
    ''' </summary>
    Private Sub ShowHideOrders(ByVal bShow As Boolean)
        If bShow Then
            flpOrders.Visible = True
            lblNoOrders.Visible = False
        Else
            lblNoOrders.Visible = True
            flpOrders.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the condition's orders in a reused pool of ctlOrder controls, creating controls only
    ''' when the pool is too small. Controls left over from a longer list are hidden.
    ''' </summary>
    Private Sub DisplayOrders(ByVal nStep As Integer, ByVal oCondition As ITradeCondition)
        Dim nIndex As Integer
        Dim ctlOrder As ctlOrder
        ' Displays a copy of the order list. UpdateOrderData later finds each order by index in
        ' Orders().
        Dim colOrders As IList(Of ITradePlanOrder) = oCondition.OrdersCopy()
        Dim oOrder As ITradePlanOrder

        If colOrders.Count <= 0 Then
            ShowHideOrders(False)
            Exit Sub
        End If

        'present the orders associated with this condition
        flpOrders.Visible = False
        For nIndex = 0 To colOrders.Count - 1
            oOrder = colOrders.Item(nIndex)
            If nIndex > mlistOrderContols.Count - 1 Then
                'Add a new order control
                ctlOrder = New ctlOrder
                ' The index given at creation is the control's position in mlistOrderContols.
                ' Controls are reused by that same position, so the index also matches the order's
                ' position in the list.
                ctlOrder.Initialize(moTradePlan, moOrderSupport, nIndex, mnAllowedClass, mdCurrentClose, mdelAddParam)
                AddHandler ctlOrder.OrderDataChanged, AddressOf UpdateOrderData
                AddHandler ctlOrder.DeleteOrder, AddressOf DeleteOrder
                AddHandler ctlOrder.AddStrategyWizardParam, AddressOf AddStrategyWizardOrderParam
                If nIndex = 0 Then
                    ' Only the first control gets an explicit width, the panel width plus a scroll
                    ' bar. The later controls are docked to Fill and take their size from the
                    ' panel's layout.
                    ctlOrder.Width = flpOrders.DisplayRectangle.Width + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
                Else
                    ctlOrder.Dock = System.Windows.Forms.DockStyle.Fill
                End If
                flpOrders.Controls.Add(ctlOrder)
                mlistOrderContols.Add(ctlOrder)
            Else
                'Pick up the current order control
                ctlOrder = mlistOrderContols.Item(nIndex)
            End If

            'Ensure that the values on the likely to present order are correct
            EnsureOrderLevel(oOrder)

            ctlOrder.SetValues(nStep, oOrder)
            ctlOrder.Show()
        Next

        'Refreshing the GUI
        ShowHideOrders(True)

        ' After a For loop the counter is one past the last value, so nIndex equals the order
        ' count here. For example, with 2 orders and 4 controls, controls 2 and 3 are hidden.
        For nIndex = nIndex To mlistOrderContols.Count - 1
            ctlOrder = mlistOrderContols.Item(nIndex)
            ctlOrder.Hide()
        Next

        flpOrders.Refresh()

    End Sub

    ''' <summary>
    ''' Handles a ctlOrder's OrderDataChanged event. It copies the edited values of the order at
    ''' nOrderIndex back into the selected condition and marks the plan as changed.
    ''' </summary>
    Private Sub UpdateOrderData(ByVal nOrderIndex As Integer)
        Dim nStepIndex As Integer
        Dim nConditionIndex As Integer
        Dim oCondition As ITradeCondition
        Dim oOrder As ITradePlanOrder
        Dim ctlOrder As ctlOrder
        Dim bLocked As Boolean

        ' Ignored while the form is being filled, so that loading values into the order controls
        ' does not count as an edit.
        If mbInit Then Exit Sub

        GetCurrentSelections(nStepIndex, nConditionIndex, bLocked)
        If nStepIndex < 0 Or nConditionIndex < 0 Then Exit Sub
        oCondition = moTradePlan.Steps.Item(nStepIndex).Conditions.Item(nConditionIndex)
        ' nOrderIndex indexes both Orders() and mlistOrderContols. This relies on the controls
        ' being kept in order position by DisplayOrders.
        oOrder = oCondition.Orders().Item(nOrderIndex)

        ctlOrder = mlistOrderContols(nOrderIndex)
        ctlOrder.GetValues(nStepIndex, nConditionIndex, oOrder)
        flpOrders.Refresh()

        'Flag data as changed
        ConditionDataChanged(True)
    End Sub

    ''' <summary>
    ''' Adds an order to the selected condition unless it is locked, then redraws only the order
    ''' panel rather than the whole plan.
    ''' </summary>
    Private Sub AddOrder()
        Dim nStepIndex As Integer
        Dim nConditionIndex As Integer
        Dim oStep As ITradeStep
        Dim oCondition As ITradeCondition
        Dim bLocked As Boolean

        'Add an order to the selected condition
        GetCurrentSelections(nStepIndex, nConditionIndex, bLocked)
        If Not bLocked Then
            oStep = moTradePlan.Steps.Item(nStepIndex)
            oCondition = oStep.Conditions.Item(nConditionIndex)

            AddOrderToCondition(oCondition, nStepIndex)
            DisplayOrders(nStepIndex, oCondition)

            'Flag data as changed
            ConditionDataChanged(True)
        Else
            MsgBox(TL("You cannot add an order to this condition as it has already been passed over."), MsgBoxStyle.Information, TL("Add Order Error"))
        End If
    End Sub


End Class
