' Displays a trade plan as a flat grid: each step has a header row, followed by that step's
' condition rows. The grid is a C1 TrueDBGrid bound to a private DataTable. Initialize must run
' first to build the table and bind the grid. DisplayTradePlan then refills the table from an
' ITradePlan, and UpdateCondition and NextStep read or patch single rows by step and condition
' index. Grid format and style events turn the stored zero-based indices into one-based text,
' shade locked and step rows, and ask the host through OnValidateCondition which cells to mark
' invalid. Selection, double-click and Next-column edits are reported back through events.
Imports System
Imports System.Windows.Forms
Imports DravoNo

''' <summary>
''' Every row carries zero-based StepNumber and ConditionNumber. A ConditionNumber of -1 marks a
''' step header row, and that is how every handler below tells the two row kinds apart.
''' </summary>
Friend Class ctlTradePlanViewer
    Inherits DravoNo.ctlBase

#Region "Public Types and Events"
    ''' <summary>
    ''' Only enuFullEdit makes the grid updatable and unlocks the Next column; enuReadOnly leaves
    ''' every column locked.
    ''' </summary>
    Friend Enum enuViewMode
        enuReadOnly = 1
        enuFullEdit = 2
    End Enum

    ''' <summary>
    ''' Result of CurrentSelectedType. A selected condition row gives enuTradeCondition even though
    ''' it also carries a step, and enuNone means no row is selected.
    ''' </summary>
    Friend Enum enuTradePlanSelection
        enuNone
        enuTradeStep
        enuTradeCondition
    End Enum

    Friend Delegate Sub OnAddTradeStepEventHandler(ByVal nSelectedStep As Integer)
    Friend Event OnAddTradeStep As OnAddTradeStepEventHandler

    Friend Delegate Sub OnRemoveTradeStepEventHandler(ByVal nStepIndex As Integer)
    Friend Event OnRemoveTradeStep As OnRemoveTradeStepEventHandler

    ''' <summary>
    ''' Passed with OnGridDoubleClick. When no row is selected, bValidClick is False and both
    ''' indices are -1.
    ''' </summary>
    Friend Structure GridEventArgs
        Public ReadOnly bValidClick As Boolean
        Public ReadOnly nStep As Integer
        Public ReadOnly nCondition As Integer

        Friend Sub New(ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bValidClick As Boolean)
            Me.bValidClick = bValidClick
            Me.nStep = nStep
            Me.nCondition = nCondition
        End Sub
    End Structure

    ''' <summary>
    ''' Raised from the CGrid selection handler: the step event for a step header row, the condition
    ''' event for a condition row. bLocked is that row's Locked value.
    ''' </summary>
    Friend Delegate Sub OnSelectedStepChangedEventHandler(ByVal nStepIndex As Integer, ByVal bLocked As Boolean)
    Friend Event OnSelectedStepChanged As OnSelectedStepChangedEventHandler
    Friend Delegate Sub OnSelectedConditionChangedEventHandler(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal bLocked As Boolean)
    Friend Event OnSelectedConditionChanged As OnSelectedConditionChangedEventHandler

    ''' <summary>
    ''' Raised after a column edit commits, with the indices of the row that was edited.
    ''' </summary>
    Friend Delegate Sub OnNextStepUpdatedEventHandler(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer)
    Friend Event OnNextStepUpdated As OnNextStepUpdatedEventHandler

    Friend Delegate Sub OnGridDoubleClickEventHandler(ByVal sender As Object, ByVal e As GridEventArgs)
    Friend Event OnGridDoubleClick As OnGridDoubleClickEventHandler

    ''' <summary>
    ''' Raised while styling each condition cell so the host can fill nError by reference. The
    ''' viewer reads only nError back.
    ''' </summary>
    Friend Delegate Sub OnValidateConditionEventHandler(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByRef nError As DravoNo.ITradePlan.enuValidationError, ByRef sError As String)
    Friend Event OnValidateCondition As OnValidateConditionEventHandler
#End Region

#Region "Private Members"
    ''' <summary>
    ''' Locked rows get LOCKED_COLOR before step headers are checked for STEPCOLOR; INVALIDCOLOR
    ''' marks single cells that fail validation.
    ''' </summary>
    Private ReadOnly STEPCOLOR As Color = Color.Aquamarine
    Private ReadOnly LOCKED_COLOR As Color = Color.LightGray
    Private ReadOnly INVALIDCOLOR As Color = Color.Tomato
    ''' <summary>
    ''' Wraps tdbTradePlan once InitGrid runs; its SelectionChanged event and SelectRow method drive
    ''' selection in this control.
    ''' </summary>
    Private WithEvents moGridTradePlan As VTUtility100.CGrid

    ''' <summary>
    ''' Built by InitData and Nothing until Initialize runs, so DisplayTradePlan exits early before
    ''' then.
    ''' </summary>
    Private mdtTradePlan As DataTable
    Private mnViewMode As enuViewMode
    ''' <summary>
    ''' Gates OnGridDoubleClick; it is True until Initialize overwrites it.
    ''' </summary>
    Private mbEdit As Boolean = True

#End Region

#Region "Constructors and Disposers"
    Public Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


#End Region

#Region "Form Translation "
    Protected Overrides Sub TranslateForm()
        fraTradePlan.Text = DravoNo.modLocalize.TL("Trade Plan View")
        ttMain.SetToolTip(tdbTradePlan, DravoNo.modLocalize.TL("Trade Plan Display."))
    End Sub
#End Region

#Region "C1TrueDbGrid Event Handles"
    ''' <summary>
    ''' Only Step and Next come through here, because InitGrid sets their NumberFormat to
    ''' "FormatText Event". Both show one-based numbers from zero-based stored values. A header with
    ''' StepNumber 2 shows 3 in Step, a condition whose Next is 4 shows 5, and Next 0 shows the
    ''' localized End.
    ''' </summary>
    Private Sub tdbTradePlan_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbTradePlan.FormatText
        Dim sName As String = String.Empty

        Try
            Dim nRec As Integer
            Dim nStep As Integer
            Dim nCondition As Integer

            ' Negative rows are not data rows, so there are no cell values to read.
            If (e.Row < 0) Then Exit Sub

            nStep = CInt(tdbTradePlan.Columns.Item("StepNumber").CellValue(e.Row))
            nCondition = CInt(tdbTradePlan.Columns.Item("ConditionNumber").CellValue(e.Row))
            ' Next is read only for condition rows, because step headers hold -1 there.
            If (nCondition >= 0) Then
                nRec = CInt(tdbTradePlan.Columns.Item("Next").CellValue(e.Row))
            End If

            Select Case e.Column.DataField.ToUpper
                Case "STEP"
                    ' Step text appears only on header rows, leaving the condition rows beneath it
                    ' blank.
                    If (nCondition >= 0) Then
                        e.Value = ""
                    Else
                        e.Value = (nStep + 1).ToString
                    End If
                Case "NEXT"
                    If (nCondition < 0) Then
                        e.Value = ""
                    ElseIf (nRec > 0) Then
                        e.Value = (nRec + 1).ToString
                    Else
                        e.Value = DravoNo.modLocalize.TL("End")
                    End If
            End Select
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sName)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sName, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs for each row because InitGrid sets FetchRowStyles. Locked is tested first, so a locked
    ''' step header stays gray rather than step-colored, and unlocked condition rows keep the
    ''' default color.
    ''' </summary>
    Private Sub tdbTradePlan_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles tdbTradePlan.FetchRowStyle
        Dim sName As String = String.Empty

        Try
            If (CBool(tdbTradePlan.Columns("Locked").CellValue(e.Row))) Then
                e.CellStyle.BackColor = LOCKED_COLOR
            ElseIf (CInt(tdbTradePlan.Columns("ConditionNumber").CellValue(e.Row)) < 0) Then
                e.CellStyle.BackColor = STEPCOLOR
            End If
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sName)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sName, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fires only for OrdersSummary and Next, the two columns InitGrid marks with FetchStyle. For
    ''' condition rows the host validates the condition, and a cell turns red only when the error
    ''' matches its column: enuInvalidExpression for OrdersSummary, enuInvalidRoute for Next.
    ''' </summary>
    Private Sub tdbTradePlan_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles tdbTradePlan.FetchCellStyle
        Dim sName As String = String.Empty
        Dim bExpression As Boolean
        Dim bNext As Boolean

        Try
            Dim nStep As Integer
            Dim nCondition As Integer
            Dim nError As DravoNo.ITradePlan.enuValidationError

            nStep = CInt(tdbTradePlan.Columns.Item("StepNumber").CellValue(e.Row))
            nCondition = CInt(tdbTradePlan.Columns.Item("ConditionNumber").CellValue(e.Row))
            bExpression = (StrComp(e.Column.DataColumn.DataField, "ORDERSSUMMARY", CompareMethod.Text) = 0)
            bNext = (StrComp(e.Column.DataColumn.DataField, "NEXT", CompareMethod.Text) = 0)

            ' Step header rows are never validated.
            If (nCondition >= 0) Then
                RaiseEvent OnValidateCondition(nStep, nCondition, nError, "")

                If ((bExpression And nError = DravoNo.ITradePlan.enuValidationError.enuInvalidExpression) Or (bNext And nError = DravoNo.ITradePlan.enuValidationError.enuInvalidRoute)) Then
                    e.CellStyle.BackColor = INVALIDCOLOR
                End If
            End If

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sName)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the current row's indices only when a row is selected, otherwise sends -1 for both.
    ''' Nothing is raised when Initialize was called with bEdit False.
    ''' </summary>
    Private Sub tdbTradePlan_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbTradePlan.DoubleClick
        Dim sName As String = String.Empty

        Try
            Dim nStep As Integer = -1
            Dim nCondition As Integer = -1

            If (tdbTradePlan.SelectedRows.Count > 0) Then
                nStep = tdbTradePlan.Columns.Item("StepNumber").Value
                nCondition = tdbTradePlan.Columns.Item("ConditionNumber").Value
            End If

            If (mbEdit) Then
                RaiseEvent OnGridDoubleClick(Me, New GridEventArgs(nStep, nCondition, (tdbTradePlan.SelectedRows.Count > 0)))
            End If
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sName)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sName, True)
        End Try
    End Sub


    ''' <summary>
    ''' Converts what the user types into Next from a one-based step to the stored zero-based index
    ''' before it commits. Typing 4 stores 3, which FormatText shows as 4 again. Typing 1, 0, a
    ''' negative number or non-numeric text stores 0, which shows as End.
    ''' </summary>
    Private Sub tdbTradePlan_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles tdbTradePlan.BeforeColUpdate
        Dim sName As String = String.Empty

        Try
            ' The grid bookmark is used directly as the row index into mdtTradePlan.
            Dim nStep As Integer = mdtTradePlan.Rows.Item(tdbTradePlan.Bookmark)("StepNumber")
            Dim nCondition As Integer = mdtTradePlan.Rows.Item(tdbTradePlan.Bookmark)("ConditionNumber")
            Dim bLocked As Boolean = mdtTradePlan.Rows.Item(tdbTradePlan.Bookmark)("Locked")

            If (nCondition >= 0) Then
                If (StrComp(e.Column.DataColumn.DataField, "NEXT", CompareMethod.Text) = 0) Then

                    ' A locked condition rejects the edit with a message and keeps its old value.
                    ' A condition is locked when its step is behind the plan's current step or it
                    ' has submitted orders.
                    If (bLocked = True) Then
                        MsgBox(DravoNo.modLocalize.TL("This condition cannot be edited due to an order being submitted for it."), MsgBoxStyle.Information, DravoNo.modLocalize.TL("Condition Locked"))
                        e.Cancel = True
                        Exit Sub
                    Else
                        If (IsNumeric(e.Column.DataColumn.Value) = False) Then
                            e.Column.DataColumn.Value = 0
                        Else
                            If (CInt(e.Column.DataColumn.Value) <= 1) Then
                                e.Column.DataColumn.Value = 0
                            Else
                                e.Column.DataColumn.Value = CInt(e.Column.DataColumn.Value) - 1
                            End If
                        End If
                        Exit Sub
                    End If
                End If
            Else
                ' Any edit on a step header row is forced to 0.
                e.Column.DataColumn.Value = 0
            End If

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sName)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sName, True)
        End Try
    End Sub

    ''' <summary>
    ''' Notifies the host after a commit so it can apply the new Next value. A negative bookmark
    ''' means there is no current row, and nothing is raised.
    ''' </summary>
    Private Sub tdbTradePlan_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbTradePlan.AfterColUpdate
        Dim sName As String = String.Empty

        Try
            If (tdbTradePlan.Bookmark >= 0) Then
                Dim nStep As Integer = mdtTradePlan.Rows.Item(tdbTradePlan.Bookmark)("StepNumber")
                Dim nCondition As Integer = mdtTradePlan.Rows.Item(tdbTradePlan.Bookmark)("ConditionNumber")

                RaiseEvent OnNextStepUpdated(nStep, nCondition)
            End If

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sName)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sName, True)
        End Try
    End Sub
#End Region

#Region "CGrid Event Handler"
    ''' <summary>
    ''' Maps the CGrid selection to one of two events; clearing the selection raises neither.
    ''' </summary>
    Private Sub moGridTradePlan_SelectionChanged() Handles moGridTradePlan.SelectionChanged
        Dim sName As String = String.Empty

        Try
            Dim nStep As Integer
            Dim nCondition As Integer
            Dim bLocked As Boolean

            GetCurrentSelections(nStep, nCondition, bLocked)

            If ((nStep > -1) And (nCondition = -1)) Then
                RaiseEvent OnSelectedStepChanged(nStep, bLocked)
            ElseIf (nCondition > -1) Then
                RaiseEvent OnSelectedConditionChanged(nStep, nCondition, bLocked)
            End If

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sName)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sName, True)
        End Try
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' InitData must come before InitGrid because the grid binds to the table that InitData
    ''' creates.
    ''' </summary>
    Friend Sub Initialize(ByVal nViewMode As enuViewMode, ByVal bEdit As Boolean)
        InitData()
        InitGrid(nViewMode)
        mbEdit = bEdit
    End Sub

    Private Sub InitData()
        mdtTradePlan = New DataTable("TradePlanData")
        mdtTradePlan.Columns.Add("Step", GetType(Int32))
        mdtTradePlan.Columns.Add("ConditionSummary", GetType(String))
        mdtTradePlan.Columns.Add("OrdersSummary", GetType(String))
        mdtTradePlan.Columns.Add("Next", GetType(Int32))
        mdtTradePlan.Columns.Add("StepNumber", GetType(Int32))
        mdtTradePlan.Columns.Add("ConditionNumber", GetType(Int32))
        mdtTradePlan.Columns.Add("Locked", GetType(Boolean))
    End Sub

    Private Sub InitGrid(ByVal nViewMode As enuViewMode)
        Dim oIni As VTUtility100.CIni
        ' One width per table column, in InitData order, with 0 for the three index columns that
        ' InitGrid hides. These are the default widths passed to LoadGrid along with the ini
        ' store.
        Dim aDefaultSizes() As Integer = {30, 138, 455, 29, 0, 0, 0}

        oIni = New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath(), EvveRen.CDBUtils.INITableName())
        tdbTradePlan.SetDataBinding(mdtTradePlan, "", True)
        VTUtility100.CGrid.InitGrid(tdbTradePlan)
        VTUtility100.CGrid.LoadGrid(oIni, tdbTradePlan, aDefaultSizes)
        oIni.Dispose()
        moGridTradePlan = New VTUtility100.CGrid(tdbTradePlan, VTUtility100.CGrid.enuMultiSelect.enuMultiSelectSimple, False)
        tdbTradePlan.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        tdbTradePlan.FetchRowStyles = True
        ' Routes the display of these two columns through tdbTradePlan_FormatText, where the
        ' zero-based indices become one-based text.
        tdbTradePlan.Columns.Item("Step").NumberFormat = "FormatText Event"
        tdbTradePlan.Columns.Item("Next").NumberFormat = "FormatText Event"

        tdbTradePlan.Splits(0).DisplayColumns("OrdersSummary").FetchStyle = True
        tdbTradePlan.Splits(0).DisplayColumns("Next").FetchStyle = True

        ' The index and lock columns stay in the table for lookups and styling but are not shown.
        tdbTradePlan.Splits(0).DisplayColumns("StepNumber").Visible = False
        tdbTradePlan.Splits(0).DisplayColumns("ConditionNumber").Visible = False
        tdbTradePlan.Splits(0).DisplayColumns("Locked").Visible = False

        ' Next is the only column that can be edited, and only in full-edit mode; BeforeColUpdate
        ' converts what is typed there.
        tdbTradePlan.AllowUpdate = (nViewMode = enuViewMode.enuFullEdit)
        tdbTradePlan.Splits(0).DisplayColumns("Step").Locked = True
        tdbTradePlan.Splits(0).DisplayColumns("ConditionSummary").Locked = True
        tdbTradePlan.Splits(0).DisplayColumns("OrdersSummary").Locked = True
        tdbTradePlan.Splits(0).DisplayColumns("Next").Locked = (nViewMode <> enuViewMode.enuFullEdit)
    End Sub

    ''' <summary>
    ''' Saves the grid layout to the given ini store before dropping the table and the wrapper.
    ''' After this, DisplayTradePlan returns without doing anything until Initialize runs again.
    ''' </summary>
    Friend Sub Terminate(ByVal oIni As VTUtility100.CIni)
        VTUtility100.CGrid.SaveGrid(oIni, tdbTradePlan)

        If Not (mdtTradePlan Is Nothing) Then mdtTradePlan.Dispose()
        mdtTradePlan = Nothing
        moGridTradePlan = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds every row from the plan, then reselects the row whose indices equal nSelectStep and
    ''' nSelectCondition; pass -1 as the condition to reselect a step header. Nothing changes if the
    ''' plan or table is missing or GetLastRec returns a negative value.
    ''' </summary>
    Friend Sub DisplayTradePlan(ByVal oTradePlan As DravoNo.ITradePlan, ByVal oDP As DravoNo.CNSDPBase, ByVal sDefaultRoute As String, ByVal nSelectStep As Integer, ByVal nSelectCondition As Integer)
        Dim nStep As Integer
        Dim oStep As ITradeStep
        Dim nCondition As Integer
        Dim oCondition As ITradeCondition
        Dim nLastRec As Integer
        Dim bLocked As Boolean

        If (oTradePlan Is Nothing) Then Exit Sub
        If (mdtTradePlan Is Nothing) Then Exit Sub

        nLastRec = CTradePlanUtils.GetLastRec(oDP)
        If (nLastRec < 0) Then Exit Sub

        ' Clears the old rows and the selection before refilling.
        mdtTradePlan.Clear()
        moGridTradePlan.SelectRow(-1)

        For Each oStep In oTradePlan.Steps
            ' Steps before the plan's current step are locked: with CurrentStep 2, steps 0 and 1
            ' are locked and step 2 is not. nStep starts at 0 and counts each step in order.
            bLocked = (oTradePlan.CurrentStep > nStep)
            ' Step 0 is labelled Initial Order instead of using GetStepSummary.
            If (nStep > 0) Then
                AddTradePlanRow(oTradePlan.GetStepSummary(nStep), "", -1, nStep, -1, bLocked)
            Else
                AddTradePlanRow(DravoNo.modLocalize.TL("Initial Order"), "", -1, nStep, -1, bLocked)
            End If
            For Each oCondition In oStep.Conditions
                ' Conditions of type enuNone get no row, but nCondition still advances below, so
                ' row indices keep matching positions in oStep.Conditions.
                If (oCondition.ConditionType <> ITradeCondition.enuConditionType.enuNone) Then
                    ' A condition is locked when its step is locked or when it already has
                    ' submitted orders.
                    AddTradePlanRow(oCondition.ConditionSummary, oCondition.OrdersSummary(True, oTradePlan.InitialQuantity, oDP, nLastRec, False), oCondition.NextStep, nStep, nCondition, ((oCondition.SubmittedOrders.Count > 0) OrElse bLocked))
                End If
                nCondition += 1
            Next
            nStep += 1
            ' Condition numbering restarts at 0 for each step.
            nCondition = 0
        Next

        Dim i As Integer
        ' Selects only the first matching row; if none matches, nothing is selected.
        For i = 0 To mdtTradePlan.Rows.Count - 1
            If ((CInt(mdtTradePlan.Rows.Item(i)("StepNumber")) = nSelectStep) And (CInt(mdtTradePlan.Rows.Item(i)("ConditionNumber")) = nSelectCondition)) Then
                moGridTradePlan.SelectRow(i)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Step is stored as 0 because FormatText builds its text from StepNumber. Step headers pass -1
    ''' for both Next and ConditionNumber.
    ''' </summary>
    Private Sub AddTradePlanRow(ByVal sConditionDesc As String, ByVal sOrderDesc As String, ByVal nNextStep As Integer, ByVal nStepNumber As Integer, ByVal nConditionNumber As Integer, ByVal bLocked As Boolean)
        Dim dr As DataRow

        dr = mdtTradePlan.NewRow()
        dr("Step") = 0
        dr("ConditionSummary") = sConditionDesc
        dr("OrdersSummary") = sOrderDesc
        dr("Next") = nNextStep
        dr("StepNumber") = nStepNumber
        dr("ConditionNumber") = nConditionNumber
        dr("Locked") = bLocked
        mdtTradePlan.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' Returns -1 when no row is selected, and bLocked comes from the same row.
    ''' </summary>
    Friend Function CurrentStepIndex(ByRef bLocked As Boolean) As Integer
        Dim nCondition As Integer
        Dim nStep As Integer

        GetCurrentSelections(nStep, nCondition, bLocked)

        Return nStep
    End Function

    Friend Function CurrentConditionIndex(ByRef bLocked As Boolean) As Integer
        Dim nCondition As Integer
        Dim nStep As Integer

        GetCurrentSelections(nStep, nCondition, bLocked)

        Return nCondition
    End Function

    ''' <summary>
    ''' Reads only the first selected row. With no selection the outputs become -1, -1 and False, so
    ''' callers can test for -1.
    ''' </summary>
    Friend Sub GetCurrentSelections(ByRef nStep As Integer, ByRef nCondition As Integer, ByRef bLocked As Boolean)
        Dim nRow As Integer

        If (tdbTradePlan.SelectedRows.Count > 0) Then
            nRow = tdbTradePlan.SelectedRows(0)
            nStep = CInt(tdbTradePlan.Columns.Item("StepNumber").CellValue(nRow))
            nCondition = CInt(tdbTradePlan.Columns.Item("ConditionNumber").CellValue(nRow))
            bLocked = CBool(tdbTradePlan.Columns.Item("Locked").CellValue(nRow))
        Else
            nStep = -1
            nCondition = -1
            bLocked = False
        End If
    End Sub

    ''' <summary>
    ''' Selects the header row of the given step; an unknown step leaves the selection unchanged.
    ''' </summary>
    Friend Sub SetSelectedStep(ByVal nStep As Integer)
        Dim i As Integer

        For i = 0 To mdtTradePlan.Rows.Count - 1
            If ((CInt(mdtTradePlan.Rows.Item(i)("StepNumber")) = nStep) _
                AndAlso (CInt(mdtTradePlan.Rows.Item(i)("ConditionNumber")) = -1)) Then
                moGridTradePlan.SelectRow(i)
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Patches the first row matching both indices, then repaints the grid. When no row matches,
    ''' only the repaint happens. nNextStep is stored as given, so it must already be zero-based.
    ''' </summary>
    Friend Sub UpdateCondition(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal sVirtualDesc As String, ByVal sOrderDesc As String, ByVal nNextStep As Integer)
        Dim drw As DataView

        drw = New DataView(mdtTradePlan)
        ' The filter compares both numbers, so passing -1 for the condition targets a step header
        ' row.
        drw.RowFilter = "[StepNumber] = " & CStr(nStepIndex) & " And [ConditionNumber] = " & CStr(nConditionIndex)
        If (drw.Count > 0) Then
            drw.Item(0)("ConditionSummary") = sVirtualDesc
            drw.Item(0)("OrdersSummary") = sOrderDesc
            drw.Item(0)("Next") = nNextStep
            mdtTradePlan.AcceptChanges()
        End If

        drw.Dispose()
        tdbTradePlan.Refresh()
    End Sub

    Friend ReadOnly Property CurrentSelectedType() As enuTradePlanSelection
        Get
            Dim nStep As Integer
            Dim nCondition As Integer
            Dim bLocked As Boolean

            GetCurrentSelections(nStep, nCondition, bLocked)

            ' The condition is tested first because a condition row also carries its step index.
            If (nCondition > -1) Then
                Return enuTradePlanSelection.enuTradeCondition
            ElseIf (nStep > -1) Then
                Return enuTradePlanSelection.enuTradeStep
            Else
                Return enuTradePlanSelection.enuNone
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored zero-based Next of the matching row, or 0 when no row matches, which is
    ''' also the value displayed as End. A step header row gives -1.
    ''' </summary>
    Friend ReadOnly Property NextStep(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer) As Integer
        Get
            Dim drw As DataView

            drw = New DataView(mdtTradePlan)
            drw.RowFilter = "[StepNumber] = " & CStr(nStepIndex) & " AND [ConditionNumber] = " & CStr(nConditionIndex)
            Dim nNext As Integer = 0
            If (drw.Count > 0) Then nNext = CInt(drw.Item(0)("Next"))
            drw.Dispose()
            Return nNext
        End Get
    End Property

#End Region

End Class
