' Lets the user edit one trade condition, identified by a step number and a condition number, in
' one of two modes chosen by the condition's virtual type. Initialize stores the condition and the
' caller's callback, builds an in-memory table of stop parameters bound to a grid, and then either
' fills that table or creates a script editor. Grid edits are checked as Single values, copied
' back into the condition's stop, and reported through the callback. Script text is written to
' VBARule on every document change, while Apply compiles it first and the modal formula builder
' feeds text back through three attached handlers. Initialize must run before the form is used,
' and the grid layout is loaded from the ini table there and saved again when the form closes.
Option Strict On
Option Explicit On

Imports DravoNo.modLocalize
Imports DravoNo.modOTError
Imports DravoNo.ctlBase
Imports VTUtility100.CUtility
Imports VTUtility100.modAppUtils
Imports VTUtility100.CGrid
Imports C1.Win.C1TrueDBGrid
Imports EvveRen.CDBUtils


Imports Editor
Imports VTVBA100
Imports DravoNo

''' <summary>
''' Builds on frmBase, which supplies the TranslateForm hook overridden below and the ttMain tooltip
''' used there.
''' </summary>
Public Class frmEditCondition
    Inherits frmBase

#Region " Constructor "

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region " Private Member Varibles "

    ''' <summary>
    ''' The condition being edited is held by reference, so grid and editor changes are written
    ''' straight into the caller's object rather than into a copy owned by this form.
    ''' </summary>
    Private moCondition As DravoNo.ITradeCondition
    ''' <summary>
    ''' Optional callback, called after every grid edit with the step and condition numbers; it may
    ''' be Nothing.
    ''' </summary>
    Private mdelConditionUpdated As delConditionUpdated
    ''' <summary>
    ''' Holds one row per visible stop parameter; ParameterNumber keeps the parameter's index in the
    ''' stop, so hidden parameters leave gaps in the numbering.
    ''' </summary>
    Private mdtStopParams As DataTable
    ''' <summary>
    ''' The grid is bound to this view, and AfterColUpdate walks this view when it writes values
    ''' back.
    ''' </summary>
    Private mdvStopParams As DataView
    ''' <summary>
    ''' Created in InitStopParamsGrid and kept in a field for the life of the form.
    ''' </summary>
    Private moGridStopParams As VTUtility100.CGrid
    ''' <summary>
    ''' Declared WithEvents so that DocumentChanged reaches the handler below; it is created only
    ''' for VBA conditions and stays Nothing otherwise.
    ''' </summary>
    Private WithEvents moTextEditorControl As TextEditorControl
    ''' <summary>
    ''' Step and condition numbers are passed to the update callback and to the script compiler, so
    ''' they must match the condition being edited.
    ''' </summary>
    Private mnStep As Integer
    Private mnCondition As Integer

#End Region

#Region " Overrides "

    '/ <summary>
    '/ Translates the form.
    '/ </summary>
    Protected Overrides Sub TranslateForm()

        ' Each caption and tooltip is passed through TL so it follows the active language; the
        ' ampersand marks the access key.
        cmdFormulaBuilder.Text = TL("&Formula Builder")
        cmdApplyVBA.Text = TL("&Apply")
        cmdClose.Text = TL("&Close")
        ttMain.SetToolTip(cmdFormulaBuilder, TL("Click this to bring up the formula builder."))
        ttMain.SetToolTip(cmdApplyVBA, TL("Click this to apply script to condition."))

    End Sub

#End Region

#Region " Eventhandlers "

    ''' <summary>
    ''' Saves the stop-parameter grid layout to the brokerage ini table, so that LoadGrid in
    ''' InitStopParamsGrid can restore it the next time the form opens.
    ''' </summary>
    Private Sub frmEditCondition_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Const sPROC As String = "frmEditCondition_FormClosing"
        Dim sSTACK As String = vbNullString

        Try

            Dim oIni As New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)
            VTUtility100.CGrid.SaveGrid(oIni, Me.tdbEditStopParams)
            oIni.Dispose()

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)
        End Try

    End Sub

    '/ <summary>
    '/ Handles the Before Update event of the grid.
    '/ </summary>
    Private Sub tdbEditStopParams_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles tdbEditStopParams.BeforeColUpdate

        Const sPROC As String = "tdbEditStopParams_BeforeColUpdate"
        Dim sSTACK As String = vbNullString

        Try

            ' A non-grid sender is ignored, which keeps the Columns lookup below from failing.
            Dim oGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = TryCast(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            If (oGrid Is Nothing) Then Return
            ' Validation is skipped when the grid reports no valid bookmark and no selected
            ' rows.
            If (oGrid.Bookmark < 0) AndAlso (oGrid.SelectedRows.Count = 0) Then Return
            ' The new cell text must pass as a Single; for example, typing "abc" makes
            ' ValidateGridData fail, and the cell reverts to e.OldValue before the update is
            ' committed.
            If Not ValidateGridData(e, GetType(System.Single), oGrid.Columns(e.ColIndex).Text) Then oGrid.Columns(e.ColIndex).Text = CStr(e.OldValue)

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try
    End Sub

    '/ <summary>
    '/ Handles the After Update event of the grid.
    '/ </summary>
    Private Sub tdbEditStopParams_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbEditStopParams.AfterColUpdate

        Const sPROC As String = "tdbEditStopParams_AfterColUpdate"
        Dim sSTACK As String = vbNullString

        Try
            ' Before Initialize there is no condition to write to, so the edit is not saved.
            If (moCondition Is Nothing) Then Return

            Dim nParameterNumber As Integer
            Dim fParameterValue As Single

            ' Save the updated parameter values
            Dim oStop As DravoNo.CStopBase = moCondition.Stop

            ' For example, rows with ParameterNumber 0 and 2 set ParameterValue(0) and
            ' ParameterValue(2) on the stop, and hidden parameter 1 keeps its current value.
            For ctr As Integer = 0 To mdvStopParams.Count - 1
                nParameterNumber = CInt(mdvStopParams.Item(ctr).Item("ParameterNumber"))
                fParameterValue = CSng(mdvStopParams.Item(ctr).Item("ParameterValue"))
                oStop.ParameterValue(nParameterNumber) = fParameterValue
            Next ctr
            moCondition.Stop = oStop

            ' Tells the owner which step and condition changed so it can refresh its own view.
            If Not (mdelConditionUpdated Is Nothing) Then
                mdelConditionUpdated(mnStep, mnCondition)
            End If

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try
    End Sub

    '/ <summary>
    '/ Handles the click event of the formula builder button
    '/ </summary>
    Private Sub cmdFormulaBuilder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFormulaBuilder.Click

        Const sPROC As String = "cmdFormulaBuilder_Click"
        Dim sSTACK As String = vbNullString

        Try

            ' Create the form
            Dim oForm As New frmFormulaBuilder
            ' Handlers are attached before ShowDialog because the builder is modal, and its
            ' buttons act on this form while it is open.
            InitializeFormulaBuilder(oForm)
            oForm.ShowSymbolButton = False
            oForm.ShowDialog()
            ' The builder is disposed once ShowDialog returns, whether it was closed through OK,
            ' Cancel or otherwise.
            oForm.Dispose()
            oForm = Nothing

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try
    End Sub

    '/ <summary>
    '/ Handles the click event of the apply button
    '/ </summary>
    Private Sub cmdApplyVBA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApplyVBA.Click

        Const sPROC As String = "cmdApplyVBA_Click"
        Dim sSTACK As String = vbNullString

        Try

            ' The script is compiled before it is stored; see ApplyVBA.
            ApplyVBA()

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try
    End Sub

    '/ <summary>
    '/ Handles the click event of the close button
    '/ </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Const sPROC As String = "cmdClose_Click"
        Dim sSTACK As String = vbNullString

        Try

            ' Closing raises FormClosing, which saves the grid layout.
            Me.Close()

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try
    End Sub

    '/ <summary>
    '/ Handles the changed document.
    '/ </summary>
    Private Sub moTextEditorControl_DocumentChanged(ByVal sender As Object, ByVal e As Editor.Document.DocumentEventArgs) Handles moTextEditorControl.DocumentChanged

        Const sPROC As String = "moTextEditorControl_DocumentChanged"
        Dim sSTACK As String = vbNullString

        Try

            ' Every text change writes the trimmed script straight to VBARule without compiling
            ' it; compilation happens only through ApplyVBA.
            moCondition.VBARule = e.Document.TextContent.Trim

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try

    End Sub

#End Region

#Region " Public Methods "

    '/ <summary>
    '/ Initializes the form.
    '/ </summary>
    Public Sub Initialize(ByVal nStep As Integer, ByVal nCondition As Integer, ByVal oCondition As DravoNo.ITradeCondition, ByVal delConditionUpdated As delConditionUpdated)

        ' Must be called before the form is shown. The numbers and callback are stored first, and
        ' the table and grid are built in both modes even though only one frame ends up visible.
        Const sPROC As String = "Initialize"
        Dim sSTACK As String = vbNullString

        Try

            Dim bVisible As Boolean

            Dim oIni As New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)

            mnStep = nStep
            mnCondition = nCondition
            moCondition = oCondition
            mdelConditionUpdated = delConditionUpdated

            ' The table and view must exist before InitStopParamsGrid binds the grid to the view.
            InitStopParamsData()
            InitStopParamsGrid(oIni)

            oIni.Dispose()

            ' In VBA mode the editor takes the size of the lblVBAEditor placeholder, the label is
            ' sent behind it, and the editor is loaded with the current script.
            If oCondition.VirtualType = DravoNo.ITradeCondition.enuVirtualType.VBA Then
                moTextEditorControl = New TextEditorControl(True, VTUtility100.modAppUtils.AppPath, msLanguageDll)
                moTextEditorControl.ShowLineNumbers = False
                moTextEditorControl.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
                SetControlSize(moTextEditorControl, lblVBAEditor)
                Me.lblVBAEditor.SendToBack()

                moTextEditorControl.Text = oCondition.VBARule
                moTextEditorControl.Refresh()
            Else

                ' In this mode rows are built from StopInfo; price-based stops show only
                ' PRICE-type parameters, and other stops show everything except a parameter named
                ' "ATR Periods" (case-insensitive). For example, a non-price stop with "ATR
                ' Periods" and "Multiplier" gives a single row, Multiplier, with ParameterNumber
                ' 1.
                For ctr As Integer = 0 To oCondition.StopInfo.nNumParams - 1

                    If (oCondition.Stop.PriceBased) Then
                        bVisible = (oCondition.Stop.ParameterType(ctr) = DravoNo.enuParamType.PRICE)
                    Else
                        bVisible = (StrComp("ATR Periods", oCondition.Stop.ParameterName(ctr), CompareMethod.Text) <> 0)
                    End If

                    If (bVisible) Then

                        Dim oRow As DataRow = mdtStopParams.NewRow

                        oRow.Item("ParameterNumber") = ctr
                        ' The unit decides the label suffix: ATR gives "Name (ATR):" and PERCENT
                        ' gives "Name (Percent):", while VBPRICE gives the bare name with no
                        ' colon; a unit outside these four cases leaves ParameterName unset.
                        If oCondition.Stop.ParameterType(ctr) = DravoNo.enuParamType.PRICE Then
                            Select Case (oCondition.Stop.Unit)
                                Case DravoNo.enuPriceUnit.ATR : oRow.Item("ParameterName") = String.Format("{0} (ATR):", oCondition.StopInfo.asParamNames(ctr))
                                Case DravoNo.enuPriceUnit.PERCENT : oRow.Item("ParameterName") = String.Format("{0} (Percent):", oCondition.StopInfo.asParamNames(ctr))
                                Case DravoNo.enuPriceUnit.POINTS : oRow.Item("ParameterName") = String.Format("{0} (Points):", oCondition.StopInfo.asParamNames(ctr))
                                Case DravoNo.enuPriceUnit.VBPRICE : oRow.Item("ParameterName") = String.Format("{0}", oCondition.StopInfo.asParamNames(ctr))
                            End Select
                        Else
                            oRow.Item("ParameterName") = String.Format("{0}", oCondition.StopInfo.asParamNames(ctr))
                        End If

                        ' The parameters are displayed in the correct format.
                        ' For price values, they should show a currency value according to the 
                        ' decimal places. For others, they should show just the value itself without 
                        ' formatting
                        If oCondition.Stop.ParameterType(ctr) = DravoNo.enuParamType.PRICE Then
                            oRow.Item("ParameterValue") = CUtility.FormatPrice(oCondition.StopInfo.afParamValues(ctr))
                        Else
                            oRow.Item("ParameterValue") = oCondition.StopInfo.afParamValues(ctr).ToString
                        End If

                        mdtStopParams.Rows.Add(oRow)
                    End If
                Next ctr

            End If
            ' Exactly one frame is shown for the Condition and VBA types; any other virtual type
            ' hides both.
            Me.fraStopParameters.Visible = (oCondition.VirtualType = DravoNo.ITradeCondition.enuVirtualType.Condition)
            Me.fraVBAEditor.Visible = (oCondition.VirtualType = DravoNo.ITradeCondition.enuVirtualType.VBA)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            ' Unlike the event handlers, this and the other public members pass False as the last
            ' LogError argument.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK, False)

        End Try
    End Sub

    '/ <summary>
    '/ Fill in the Stop Parameter Values in the Edit Condition dialog with the data
    '/ </summary>
    Public Sub RefreshData()

        ' Re-reads values from the condition's stop into the existing rows, without adding or
        ' removing any, so it relies on Initialize having built the table. The CStr text is
        ' converted back to Single by the typed column.
        Const sPROC As String = "RefreshData"
        Dim sSTACK As String = vbNullString

        Dim nParameterNumber As Integer

        Try
            'Fill in the Stop Parameter Values for the Condition Edit dialog from the condition's stop
            For Each oRow As DataRow In mdtStopParams.Rows
                nParameterNumber = CInt(oRow("ParameterNumber"))
                oRow("ParameterValue") = CStr(moCondition.Stop.ParameterValue(nParameterNumber))
            Next
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), False)

        End Try
    End Sub

    '/ <summary>
    '/ Gets the step.
    '/ </summary>
    Public ReadOnly Property [Step]() As Integer
        Get

            Const sPROC As String = "get_Step"
            Dim sSTACK As String = vbNullString

            Try
                ' Returns the step number stored by Initialize, or 0 before that.
                Return mnStep
            Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
                LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), False)

            End Try
        End Get
    End Property

    '/ <summary>
    '/ Gets the condition.
    '/ </summary>
    Public ReadOnly Property Condition() As Integer
        Get

            Const sPROC As String = "get_Condition"
            Dim sSTACK As String = vbNullString

            Try

                ' Returns the condition number stored by Initialize, or 0 before that.
                Return mnCondition

            Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
                LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), False)

            End Try
        End Get
    End Property

#End Region

#Region " Private Methods "

    '/ <summary>
    '/ Initializes the stop params data.
    '/ </summary>
    Private Sub InitStopParamsData()

        ' ParameterValue is typed Single, so grid input is stored as a number, and the CSng calls
        ' in AfterColUpdate receive numeric values.
        mdtStopParams = New DataTable("StopParameters")
        mdtStopParams.Columns.Add("ParameterNumber", GetType(Integer))
        mdtStopParams.Columns.Add("ParameterName", GetType(String))
        mdtStopParams.Columns.Add("ParameterValue", GetType(Single))

        mdvStopParams = New DataView(mdtStopParams)

    End Sub

    '/ <summary>
    '/ Initializes the stop parameter grid.
    '/ </summary>
    Private Sub InitStopParamsGrid(ByVal oIni As VTUtility100.CIni)

        Dim anInitialColumnWidths() As Integer
        ' Index 0 is the name column width and index 1 is the value column width; both are passed
        ' to LoadGrid together with the ini.
        ReDim anInitialColumnWidths(1)

        With anInitialColumnWidths
            .SetValue(192, 0)       ' Parameter name
            .SetValue(30, 1)        ' Parameter Value
        End With

        ' The grid is prepared and its saved layout loaded before it is wrapped and bound; data
        ' binding comes last.
        VTUtility100.CGrid.InitGrid(Me.tdbEditStopParams)
        VTUtility100.CGrid.LoadGrid(oIni, tdbEditStopParams, anInitialColumnWidths)

        moGridStopParams = New VTUtility100.CGrid(Me.tdbEditStopParams, VTUtility100.CGrid.enuMultiSelect.None, False)

        tdbEditStopParams.MarqueeStyle = MarqueeEnum.NoMarquee
        ' The name column, found by its caption "Parameter Name", is locked so that only the
        ' values can be edited.
        tdbEditStopParams.Splits(0).DisplayColumns("Parameter Name").Locked = True

        Me.tdbEditStopParams.SetDataBinding(mdvStopParams, "", True)

    End Sub

    '/ <summary>
    '/ Handles the apply button click event of the formula builder.
    '/ </summary>
    Public Sub frmFormulaBuilder_ApplyButtonClicked(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)

        Const sPROC As String = "frmFormulaBuilder_ApplyButtonClicked"
        Dim sSTACK As String = vbNullString

        Try

            ' Apply in the builder copies its text into the editor and compiles it, but leaves the
            ' builder open.
            moTextEditorControl.Text = e.FormulaText
            ApplyVBA()

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try

    End Sub

    '/ <summary>
    '/ Handles the cancel button click event of the formula builder.
    '/ </summary>
    Public Sub frmFormulaBuilder_CancelButtonClicked(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)

        Const sPROC As String = "frmFormulaBuilder_CancelButtonClicked"
        Dim sSTACK As String = vbNullString

        Try

            ' Cancel leaves the editor text as it was, and only detaches the handlers and closes
            ' the builder.
            TerminateFormulaBuilder(CType(sender, VTVBA100.frmFormulaBuilder))

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try

    End Sub

    '/ <summary>
    '/ Handles the ok button click event of the formula builder.
    '/ </summary>
    Public Sub frmFormulaBuilder_OKButtonClicked(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)

        Const sPROC As String = "frmFormulaBuilder_OKButtonClicked"
        Dim sSTACK As String = vbNullString

        Try

            ' OK copies the builder's text without compiling it, then detaches the handlers and
            ' closes the builder.
            moTextEditorControl.Text = e.FormulaText
            TerminateFormulaBuilder(CType(sender, VTVBA100.frmFormulaBuilder))

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sSTACK)
            LogError(exc, Err.Number, Err.Description, (exc.StackTrace + Environment.NewLine + Environment.NewLine + "NATIVE EXCEPTION INFO/STACK:" & Environment.NewLine & sSTACK), True)

        End Try

    End Sub

    '/ <summary>
    '/ Initializes the formula builder.
    '/ </summary>
    Private Sub InitializeFormulaBuilder(ByVal oFrm As frmFormulaBuilder)

        ' Initialize the form
        oFrm.Initialize(TL("Edit"), Editor.Enums.UserType.VTMaster)

        ' Turn off the "Save To Library" button
        oFrm.ShowSaveToLibraryButton = False

        ' Set the current formula text
        oFrm.FormulaText = moTextEditorControl.Text

        ' Set up the event handlers
        AddHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        ' All three builder buttons are handled by this form; TerminateFormulaBuilder removes
        ' exactly these three delegates.
        AddHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        AddHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked

    End Sub

    ''' <summary>
    ''' Terminates the formula builder.
    ''' </summary>
    ''' <param name="oFrm"></param>
    Private Sub TerminateFormulaBuilder(ByVal oFrm As VTVBA100.frmFormulaBuilder)

        ' Remove the event handlers
        RemoveHandler oFrm.ApplyButtonClick, AddressOf frmFormulaBuilder_ApplyButtonClicked
        ' RemoveHandler with the same AddressOf targets matches the delegates added in
        ' InitializeFormulaBuilder, so they are really detached.
        RemoveHandler oFrm.CancelButtonClick, AddressOf frmFormulaBuilder_CancelButtonClicked
        RemoveHandler oFrm.OKButtonClick, AddressOf frmFormulaBuilder_OKButtonClicked

        ' Close the form
        oFrm.Close()

        ' Refresh the text editor
        moTextEditorControl.Refresh()

    End Sub

    '/ <summary>
    '/ Applies a script.
    '/ </summary>
    Private Sub ApplyVBA()

        ' Compiles the trimmed editor text against the stored step and condition. On failure the
        ' compiler message replaces %1 in the message box and VBARule is left unchanged; on
        ' success VBARule receives the same trimmed text that was compiled.
        Dim sScript As String
        Dim sRetMsg As String = Nothing

        ' Get the script to apply
        sScript = Me.moTextEditorControl.Text.Trim

        ' Try to compile the script
        If Not CVBAUtils.CompileScript(mnStep, mnCondition, sScript, sRetMsg) Then

            ' Display the message
            MsgBox(TL("A compiler error was encountered with your VBA Script: '%1'", sRetMsg), MsgBoxStyle.Information, TL("VBA Compiler Error"))

        Else
            ' Set the new formula
            moCondition.VBARule = sScript

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Callback type that Initialize accepts and AfterColUpdate calls with the step and condition
    ''' numbers.
    ''' </summary>
    Public Delegate Sub delConditionUpdated(ByVal nStep As Integer, ByVal nCondition As Integer)

End Class
