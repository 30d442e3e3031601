' Wires the trade plan editor's form, layout, button and grid events to the trade plan object held
' in moTradePlan and the data table behind the tdbTPView grid. Rows in that grid are either step
' rows, marked by a negative ConditionNumber, or condition rows. The formatting handlers display
' the zero-based step numbers one-based and colour locked, step and invalid rows. The edit
' handlers convert typed values back before they are stored, then push them into the plan and
' redisplay it. Each handler catches only exceptions accepted by FilterNativeException, logs them
' together with the native text gathered into snNative, and swallows them.
Imports DravoNo
Imports vtBE = DravoNo
Imports vtBU = EvveRen
Imports vtUtility = VTUtility100


Partial Class ctlTradePlanEditor
	Inherits ctlBase

    ''' <summary>
    ''' Sets the caption of every frame, label, option and button, and the tooltip of each grid and
    ''' unit combo, from TL applied to a fixed English literal, so new visible text needs an entry
    ''' here.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        Me.fraTradePlanView.Text = TL("Trade Plan View")
        Me.fraVirtuals.Text = TL("Virtual Conditions")
        Me.fraStopParams.Text = TL("Stop Parameters")
        Me.fraAdjustEntryStop.Text = TL("Adjust entry stop level based on:")
        Me.lblPriorBar.Text = TL("Prior Bar:")
        Me.lblCurrentBar.Text = TL("Current Bar:")
        Me.fraAdjustStop.Text = TL("Adjust stop after entry  based on:")
        Me.optHighLowPrice.Text = TL("High\Low Prices")
        Me.optClosePrice.Text = TL("Close Prices")
        Me.optEntryHighLow.Text = TL("High\Low Price")
        Me.optEntryClose.Text = TL("Close Price")
        Me.optEntryEntry.Text = TL("Entry Price")
        Me.optEntryOpen.Text = TL("Open Price")
        Me.fraThresholdStop.Text = TL("Threshold setting:")
        Me.optUseThreshold.Text = TL("Use Threshold")
        Me.optIgnoreThreshold.Text = TL("Ignore Threshold")
        Me.fraTestStop.Text = TL("Test stop against:")
        Me.optTestBar.Text = TL("Entire Bar")
        Me.optTestTick.Text = TL("Last Price")

        Me.lblVirtualUnits.Text = TL("Units:")
        Me.chkVirtualBrokerStop.Text = TL("Use enabled stop as a broker stop.")
        Me.cmdOrderAdd.Text = TL("Add Order")
        Me.chkCloseAll.Text = TL("Close all positions for symbol when plan completes.")

        Me.lblNoOrders.Text = TL("There are no orders to display for the current selection.")

        Me.ttMain.SetToolTip(Me.tdbTPView, TL("Trade Plan display of steps and their conditions."))
        Me.ttMain.SetToolTip(Me.tdbVirtuals, TL("All available virtual conditions to add to trade plan."))
        Me.ttMain.SetToolTip(Me.tdbStopParams, TL("Parameters for the selected virtual condition above."))
        Me.ttMain.SetToolTip(Me.optHighLowPrice, TL("Use high\low prices to adjust stop level."))
        Me.ttMain.SetToolTip(Me.optClosePrice, TL("Use close prices to adjust stop level."))
        Me.ttMain.SetToolTip(Me.cmbVirtualUnits, TL("Available units that level can be calculated from."))

    End Sub

#Region "Form Load & Resize Events"

    ''' <summary>
    ''' Restores saved grid layouts and the bottom panel height the first time the control becomes
    ''' visible, and skips this work in the designer.
    ''' </summary>
    Private Sub ctlTradePlanEditor_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        ' Handed to the exception filter, and its contents are appended to the logged stack under
        ' the native exception heading.
        Dim snNative As String = String.Empty

        Try
            ' Check for control visible so we only do this once
            Dim laGridTPDef() As Integer = {31, 136, 356, 29, 0, 0, 0, 0, 0}
            ' Each array holds the default values passed to LoadGrid for one grid, so its length
            ' and order must match the way that grid is loaded.
            Dim laVirtualsDef() As Integer = {50, 162, 34}
            Dim laStopParmasDef() As Integer = {140, 70}
            Dim laAdjustEntryDef() As Integer = {45, 70, 48, 386, 24}
            Dim loIni As vtUtility.CIni

            ' Exits before the INI store is opened, so the designer never touches the brokerage
            ' database path.
            If Me.DesignMode = True Then Exit Sub

            ' Because mbSizeInfoSet is set only after a successful load, hiding and showing the
            ' control again does not reload and overwrite sizes the user has changed since.
            If Me.Visible = True AndAlso mbSizeInfoSet = False Then

                ' Settings are read from the INI table stored in the brokerage database.
                loIni = New vtUtility.CIni(vtBU.CDBUtils.BrokerageDBPath, vtBU.CDBUtils.INITableName)

                ' Load grid sizes
                vtUtility.CGrid.LoadGrid(loIni, Me.tdbTPView, laGridTPDef)
                vtUtility.CGrid.LoadGrid(loIni, Me.tdbVirtuals, laVirtualsDef)
                vtUtility.CGrid.LoadGrid(loIni, Me.tdbStopParams, laStopParmasDef)
                'Load Panel Size
                Me.pnlBottom.Height = loIni.LoadData(INI_SECTION_EDITOR, INI_ITEM_PANEL_HEIGHT, Me.pnlBottom.Height)

                ' Releases the INI object once the three grids and the panel height have been
                ' read.
                loIni.Dispose()

                mbSizeInfoSet = True

            End If

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            ' Only exceptions for which the filter returns True reach this point. Anything else
            ' propagates to the caller.
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Narrows fraVirtuals so its right edge stays clear of fraStopParams. For example, with Left
    ''' 10, Width 400, fraStopParams.Left 380 and Margin.Left 3, the frames overlap (410 &gt;= 380),
    ''' so Width becomes 380 - 10 - 3 = 367 and the right edge ends at 377.
    ''' </summary>
    Private Sub ctlTradePlanEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim snNative As String = String.Empty

        Try

            ' The frame is only ever shrunk here. A wider control leaves the width as it is.
            If fraVirtuals.Left + fraVirtuals.Width >= fraStopParams.Left Then
                fraVirtuals.Width = fraStopParams.Left - fraVirtuals.Left - fraStopParams.Margin.Left
            End If

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Switching tabs rebuilds the tab contents through SetupTabs, the same call the trade plan
    ''' grid's selection change makes.
    ''' </summary>
    Private Sub tabCondition_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabCondition.SelectedIndexChanged

        Dim snNative As String = String.Empty

        Try
            SetupTabs()

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Only the first child of flpOrders is resized, so the panel is expected to hold one control
    ''' that fills its width.
    ''' </summary>
    Private Sub flpOrders_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles flpOrders.Layout

        Dim snNative As String = String.Empty

        Try

            ' Make sure only one control in display so we can mange it seperately
            If flpOrders.Controls.Count > 0 Then
                ' When no horizontal scrollbar is shown, the vertical scrollbar width is added
                ' back. For example, with a display width of 500 and a scrollbar width of 17, the
                ' child becomes 517 wide.
                If flpOrders.HorizontalScroll.Visible Then
                    flpOrders.Controls(0).Width = flpOrders.DisplayRectangle.Width
                Else
                    flpOrders.Controls(0).Width = flpOrders.DisplayRectangle.Width + SystemInformation.VerticalScrollBarWidth
                End If
            End If

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Opens the option search dialog seeded with the plan's leg count and current search settings.
    ''' The settings are written back into moTradePlan.OptionSearchSettings only when the user
    ''' presses OK.
    ''' </summary>
    Private Sub cmdSearch_Click(sender As System.Object, e As System.EventArgs) Handles cmdSearch.Click

        Dim snNative As String = String.Empty

        Try
            Dim sfrmSearchSpace As frmOptionSearchSpace
            Dim sResult As DialogResult

            sfrmSearchSpace = New frmOptionSearchSpace()
            ' Set default number of legs and initial search space from the current trade plan
            sfrmSearchSpace.Initialize(moTradePlan.LegCount)
            sfrmSearchSpace.SetValues(moTradePlan.OptionSearchSettings)
            sResult = sfrmSearchSpace.ShowDialog(Me)

            If sResult = Windows.Forms.DialogResult.OK Then
                ' Cancel leaves the plan's search settings untouched, because GetValues is the
                ' only call that writes into them.
                sfrmSearchSpace.GetValues(moTradePlan.OptionSearchSettings)
            End If
            ' The dialog is disposed explicitly since ShowDialog does not dispose a modal form on
            ' close.
            sfrmSearchSpace.Dispose()

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the search button, applied to OptionFinderSettings.
    ''' </summary>
    Private Sub cmdSettings_Click(sender As System.Object, e As System.EventArgs) Handles cmdSettings.Click

        Dim snNative As String = String.Empty

        Try

            ' Create settings form and get results, if OK, get the values from the form for modificaitons
            Dim sfrmSettings As frmOptionFinderSettings
            Dim sResult As DialogResult

            sfrmSettings = New frmOptionFinderSettings
            ' The dialog is initialised with False before the plan's current finder settings are
            ' loaded into it.
            sfrmSettings.Initialize(False)
            sfrmSettings.SetValues(moTradePlan.OptionFinderSettings)
            sResult = sfrmSettings.ShowDialog(Me)
            If sResult = Windows.Forms.DialogResult.OK Then
                ' On OK the edited values are copied into the plan's existing OptionFinderSettings
                ' object. On any other result they are discarded.
                sfrmSettings.GetValues(moTradePlan.OptionFinderSettings)

            End If
            sfrmSettings.Dispose()

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

#Region "Grid Events"

    ''' <summary>
    ''' A new row in the trade plan grid refreshes the tabs through SetupTabs, as a tab change does.
    ''' </summary>
    Private Sub moGridTradePlan_SelectionChanged() Handles moGridTradePlan.SelectionChanged

        Dim snNative As String = String.Empty

        Try

            SetupTabs()

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the displayed text of the STEP and NEXT columns. Stored numbers are zero-based, so
    ''' 1 is added for display, and condition and step rows each blank out the column that does not
    ''' apply to them.
    ''' </summary>
    Private Sub tdbTPView_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbTPView.FormatText

        Dim snNative As String = String.Empty

        Try
            Dim lnStep, lnStopReverseStep, lnCondition As Integer

            ' fix for VCI #727 in case value is null
            If e.Row < 0 Then Exit Sub

            'Get Step Number
            lnStep = CType(tdbTPView.Columns("StepNumber").CellValue(e.Row), Integer)
            'Get condition number for currnet selection
            lnCondition = CType(tdbTPView.Columns("ConditionNumber").CellValue(e.Row), Integer)
            'Reversal Step number
            If lnCondition >= 0 Then
                ' NEXT is read only for condition rows. Step rows leave lnStopReverseStep at 0 and
                ' never show it.
                lnStopReverseStep = CType(tdbTPView.Columns("Next").CellValue(e.Row), Integer)
            End If

            Select Case e.Column.DataField.ToUpper

                ' Only step rows show a step number. For example, StepNumber 2 displays as "3",
                ' while its condition rows show an empty cell.
                Case "STEP" ' STEP
                    If lnCondition >= 0 Then
                        e.Value = ""
                    Else
                        e.Value = (lnStep + 1).ToString
                    End If


                ' A stored NEXT of 0 means the plan has no reversal step, and it is shown as the
                ' TL text for "End". A stored 4 displays as "5".
                Case "NEXT" ' NEXT
                    If lnCondition < 0 Then
                        e.Value = ""
                    Else
                        If lnStopReverseStep > 0 Then
                            e.Value = (lnStopReverseStep + 1).ToString
                        Else
                            e.Value = TL("End")
                        End If
                    End If

            End Select

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Colours whole rows: LOCKED_COLOR for locked rows, and STEPCOLOR for unlocked step rows.
    ''' Condition rows keep the default style.
    ''' </summary>
    Private Sub tdbTPView_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles tdbTPView.FetchRowStyle

        Dim snNative As String = String.Empty

        Try
            Dim lbLocked As Boolean

            ' Check if row is a step row
            ' --------------------------

            'Get Locked
            lbLocked = CType(tdbTPView.Columns("Locked").CellValue(e.Row), Boolean)

            ' The locked check comes first, so a locked row takes LOCKED_COLOR even when it is a
            ' step row.
            If lbLocked = True Then
                'Lock color if locked is true
                e.CellStyle.BackColor = LOCKED_COLOR
            ElseIf CType(tdbTPView.Columns("ConditionNumber").CellValue(e.Row), Integer) < 0 Then
                ' seen a bug here where the condition number = -10619728 it seems, but think it may be invalid bookmark.
                e.CellStyle.BackColor = STEPCOLOR
            End If


        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Marks individual cells of condition rows in INVALIDCOLOR when the plan reports a validation
    ''' error for that condition matching the cell's column.
    ''' </summary>
    Private Sub tdbTPView_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles tdbTPView.FetchCellStyle

        Dim snNative As String = String.Empty

        Try
            Dim lnStep, lnCondition As Integer
            Dim lbIsLogicIf, lbIsStopReverse As Boolean
            Dim lnValidationError As ITradePlan.enuValidationError

            'Get Step Number
            lnStep = CType(tdbTPView.Columns("StepNumber").CellValue(e.Row), Integer)
            'Get condition number for currnet selection
            lnCondition = CType(tdbTPView.Columns("ConditionNumber").CellValue(e.Row), Integer)

            'Check if Logic if
            lbIsLogicIf = StrComp(e.Column.DataColumn.DataField, "ORDERSSUMMARY", CompareMethod.Text) = 0
            ' Both column names are compared without regard to case, as in FormatText and
            ' BeforeColUpdate.
            lbIsStopReverse = StrComp(e.Column.DataColumn.DataField, "NEXT", CompareMethod.Text) = 0



            ' Validation runs only for condition rows. It runs on every cell fetch, so its cost
            ' grows with rows and columns drawn.
            If lnCondition >= 0 Then
                moTradePlan.ValidateCondition(moTradePlan.SymbolType, lnStep, lnCondition, moOrderSupport, Nothing, lnValidationError, "")
                ' The ORDERSSUMMARY cell is flagged only for invalid order support, and the NEXT
                ' cell only for an invalid stop reversal. Other errors leave both uncoloured.
                If (lbIsLogicIf And lnValidationError = ITradePlan.enuValidationError.enuOrderSupportInvalid) Or (lbIsStopReverse And lnValidationError = ITradePlan.enuValidationError.enuStopReverseInvalid) Then
                    'Invalid color if invalid
                    e.CellStyle.BackColor = INVALIDCOLOR
                End If
            End If

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' On a right click, decides which context menu items apply to the current selection and shows
    ''' mnuTradePlan at the click point.
    ''' </summary>
    Private Sub tdbTPView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tdbTPView.MouseUp

        Dim snNative As String = String.Empty

        Try
            Dim lnStep, lnCondition As Integer
            Dim lbNewStep As Boolean

            'If right click get step and condition
            If e.Button = Windows.Forms.MouseButtons.Right Then
                'Get Current Selections
                GetCurrentSelections(lnStep, lnCondition, lbNewStep)
                'Show Menus if appropriate
                mnuDeleteStep.Visible = (lnStep > -1) AndAlso (lnCondition = -1 AndAlso lbNewStep = False)
                ' Removing a condition is offered only for an existing step whose condition has no
                ' submitted orders, so conditions with orders stay in place.
                If lnStep >= 0 And lnCondition >= 0 Then
                    mnuRemoveCondition.Visible = (lbNewStep = False AndAlso moTradePlan.Steps(lnStep).Conditions(lnCondition).SubmittedOrders.Count <= 0)
                Else
                    mnuRemoveCondition.Visible = False
                End If
                ' The menu is suppressed while mdelAddParam is set or the selection is a new step.
                If lbNewStep = False AndAlso mdelAddParam Is Nothing Then
                    'SaxBasic Bug, once delegate is set to nothing Add will cause a value of nothing to be added to the delegate. Therefore error out when delegate already added.
                    mnuTradePlan.Show(tdbTPView, New Point(e.X, e.Y))
                End If
            End If

            ' Leaves before the catch block. A normal return would have the same effect here.
            Exit Sub

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Validates and converts a NEXT value typed by the user before the grid stores it. The user
    ''' types a one-based step number, and it is stored zero-based, with 0 meaning no reversal step.
    ''' </summary>
    Private Sub tdbTPView_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles tdbTPView.BeforeColUpdate

        Dim snNative As String = String.Empty

        Try
            Dim lnStep, lnCondition As Integer
            Dim lbLocked As Boolean

            'Get step and conditon numbers
            lnStep = CType(mdtTradePlan.Rows(tdbTPView.Bookmark).Item("StepNumber"), Integer)
            ' The row is read through the grid Bookmark from mdtTradePlan, so Bookmark must index
            ' the same row in the data table.
            lnCondition = CType(mdtTradePlan.Rows(tdbTPView.Bookmark).Item("ConditionNumber"), Integer)

            'get locked status - fpr Locked Condition
            lbLocked = CType(mdtTradePlan.Rows(tdbTPView.Bookmark).Item("Locked"), Boolean)

            ' For condition rows, only the NEXT column is converted. Step rows always have the
            ' edited value forced to 0.
            If lnCondition >= 0 Then
                If StrComp((e.Column.DataColumn.DataField), "NEXT", CompareMethod.Text) = 0 Then
                    'If Locked display message
                    If lbLocked = True Then
                        ' Cancelling the update keeps the old value for a locked condition, which
                        ' is one with a submitted order.
                        MsgBox(TL("This condition cannot be edited due to an order being submitted for it."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TL("Condition Locked"))
                        e.Cancel = True
                        Exit Sub
                    End If
                    'End Condition Locked Message Check 
                    If IsNumeric(e.Column.DataColumn.Value) = False Then
                        ' Non-numeric input, such as text, is stored as 0, which FormatText shows
                        ' as End.
                        e.Column.DataColumn.Value = 0

                    ElseIf CType(e.Column.DataColumn.Value, Integer) <= 1 Then
                        'Zero is no step 
                        'Sept 22, 2011 disekkowed value before and including current step fpr PR VCI #
                        'Stop Reversal going backwards.
                        e.Column.DataColumn.Value = 0 ' No Stop Reversal to go to
                    ElseIf CType(e.Column.DataColumn.Value, Integer) = lnStep + 1 Then
                        'Sept 22, 2011 disekkowed value before and including current step fpr PR VCI #
                        'Stop Reversal going to next step.
                        e.Column.DataColumn.Value = 0
                    Else
                        'Other so set to int minus one
                        e.Column.DataColumn.Value = CType(e.Column.DataColumn.Value, Integer) - 1
                    End If
                    'End Check For Stop Reversal
                End If

            Else
                'Everything at this level is cahnged when step
                e.Column.DataColumn.Value = 0
            End If

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' After a cell edit is committed, pushes the edited row into the trade plan object and redraws
    ''' the grid from the plan.
    ''' </summary>
    Private Sub tdbTPView_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbTPView.AfterColUpdate

        Dim snNative As String = String.Empty

        Try
            Dim lnStep, lnCondition As Integer
            Dim lbNewStep As Boolean


            ' A negative Bookmark means no row is current, and nothing is updated.
            If tdbTPView.Bookmark >= 0 Then

                'Get step and conditon numbers
                lnStep = CType(mdtTradePlan.Rows(tdbTPView.Bookmark).Item("StepNumber"), Integer)
                lnCondition = CType(mdtTradePlan.Rows(tdbTPView.Bookmark).Item("ConditionNumber"), Integer)

                'Update Object
                NextStepUpdated(lnStep, lnCondition, True)

                ' Re-reads the current step and condition after the update, and these are passed
                ' to DisplayTradePlan to position the redrawn grid.
                GetCurrentSelections(lnStep, lnCondition, lbNewStep)

                'Display Trade Plan
                DisplayTradePlan(moTradePlan, moOrderSupport.DefaultRoute, lnStep, lnCondition)

            End If

            Exit Sub

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

#End Region ' Grid Events

#Region "Virtuals Grid Events"

    ''' <summary>
    ''' Shows the virtuals grid in white when it is enabled and in LOCKED_COLOR when disabled, so a
    ''' locked state is visible without clicking.
    ''' </summary>
    Private Sub tdbVirtuals_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbVirtuals.EnabledChanged

        Dim snNative As String = String.Empty

        Try

            If tdbVirtuals.Enabled = True Then
                tdbVirtuals.Splits(0).Style.BackColor = Color.White
            Else
                tdbVirtuals.Splits(0).Style.BackColor = LOCKED_COLOR
            End If

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Same colouring for the stop parameter grid.
    ''' </summary>
    Private Sub tdbStopParams_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbStopParams.EnabledChanged

        Dim snNative As String = String.Empty

        Try

            If tdbStopParams.Enabled = True Then
                tdbStopParams.Splits(0).Style.BackColor = Color.White
            Else
                tdbStopParams.Splits(0).Style.BackColor = LOCKED_COLOR
            End If

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Shows the selected virtual in the panels for the current condition. An enabled virtual shows
    ''' its data for the condition, and a disabled one shows its parameters by condition name.
    ''' </summary>
    Private Sub moGridVirtuals_SelectionChanged() Handles moGridVirtuals.SelectionChanged

        Dim snNative As String = String.Empty

        Try
            Dim lnStep, lnCondition As Integer
            Dim lnRow As Integer
            Dim lbEnabled, lbNewStep As Boolean
            Dim lsCondition As String

            ' mbInit blocks re-entry, since the Show calls can raise this selection event again
            ' while the panels are being filled.
            If mbInit = True Then Exit Sub
            mbInit = True
            Try
                If tdbVirtuals.SelectedRows.Count > 0 Then
                    'Get Current
                    GetCurrentSelections(lnStep, lnCondition, lbNewStep)

                    'If param is condition show it
                    If lnStep < 0 Or lnCondition < 0 Then Exit Sub


                    lnRow = tdbVirtuals.SelectedRows(0)
                    ' The selected row index is checked against mdvVirtuals so that a stale
                    ' selection cannot index beyond the view.
                    If lnRow >= 0 And mdvVirtuals.Count > lnRow Then
                        Dim loCondition As ITradeCondition = moTradePlan.Steps(lnStep).Conditions(lnCondition)
                        'Get condition name
                        lbEnabled = CType(mdvVirtuals(lnRow)("Enabled"), Boolean)
                        lsCondition = CType(mdvVirtuals(lnRow)("Condition"), String)

                        If lbEnabled = True Then
                            ShowVirtualData(loCondition, lnStep, lbNewStep)
                        Else
                            'Bind To Grid
                            ShowVirtualParameters(loCondition, lsCondition)
                        End If
                    End If

                End If

                Exit Sub
            Finally
                ' The Finally block clears the flag on every exit, including the early Exit Sub
                ' returns and exceptions, so later selections are not blocked.
                mbInit = False
            End Try
        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the bundled virtual conditions HTML page under the application path with the shell's
    ''' default handler.
    ''' </summary>
    Private Sub lblLinkVirtualsInfo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLinkVirtualsInfo.LinkClicked

        ' Open link to view condition and defintions
        Dim snNative As String = String.Empty

        Try

            ' The path is built from AppPath, so the HTML folder must sit beside the application.
            Dim loLink As String = vtUtility.modAppUtils.AppPath & "\HTML\Virtual_Conditions.htm"
            vtUtility.CUtility.ShellExecute(0, Nothing, loLink, Nothing, Nothing, 1)

        Catch ex As Exception When vtBE.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), snNative) = True
            vtBE.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & snNative, True)
            Err.Clear()
        End Try
    End Sub

#End Region ' Virtual Grid EVents

End Class
