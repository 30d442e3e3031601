Imports DravoNo
Imports VTUtility100

''' <summary>
''' Edits a formula, checks it by compiling it, and hands it to the caller: Apply, OK and Cancel
''' raise their events with the formula in FormulaBuilderEventArgs; OK and Cancel also close a
''' builder shown with ShowDialog, with that DialogResult. The symbol button chooses the symbol
''' the formula runs on ("" = the current symbol).
''' </summary>
Public Class frmFormulaBuilder
    Inherits DravoNo.frmBase

    Public Event ApplyButtonClick(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)
    Public Event OKButtonClick(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)
    Public Event CancelButtonClick(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)
    Public Event SaveToLibraryButtonClick(ByVal sender As Object, ByVal e As NamedFormulaEventArgs)

    ''' <summary>
    ''' The project a check compiles the formula in; its script is deleted after each check.
    ''' </summary>
    Private Const CHECK_PROJECT As String = "FormulaBuilder"

    ''' <summary>
    ''' WithEvents lets moEditor_DocumentChanged mark the formula as edited.
    ''' </summary>
    Private WithEvents moEditor As Editor.TextEditorControl
    Private mnUserType As Editor.Enums.UserType
    ''' <summary>
    ''' "" stands for the current symbol. Starting with "" means MakeEventArgs never passes Nothing.
    ''' </summary>
    Private msSymbol As String = ""
    ''' <summary>
    ''' Set by any editor change. Cleared by the FormulaText setter and after Apply, and reported as
    ''' IsDirty.
    ''' </summary>
    Private mbDirty As Boolean

    Public Sub New()
        InitializeComponent()
        ' Created after InitializeComponent because pnlEditor exists only after that call.
        moEditor = New Editor.TextEditorControl(True, AppPath, msLanguageDll)
        moEditor.Dock = System.Windows.Forms.DockStyle.Fill
        pnlEditor.Controls.Add(moEditor)
    End Sub

    ''' <summary>
    ''' Sets the caption and what the formula belongs to.
    ''' </summary>
    Public Sub Initialize(ByVal sTitle As String, ByVal nUserType As Editor.Enums.UserType)
        Me.Text = sTitle
        mnUserType = nUserType
    End Sub

#Region "Properties"
    Public Property FormulaText() As String
        Get
            Return moEditor.Text
        End Get
        Set(ByVal Value As String)
            moEditor.Text = Value
            ' Cleared after the text is set, so a formula loaded through this property counts as
            ' unedited even if the assignment raised DocumentChanged.
            mbDirty = False
        End Set
    End Property

    ''' <summary>
    ''' The symbol the formula runs on; "" is the current symbol.
    ''' </summary>
    Public Property Symbol() As String
        Get
            Return msSymbol
        End Get
        Set(ByVal Value As String)
            msSymbol = Value
            ' An empty symbol shows the translated "Current". A Nothing value would throw on
            ' .Length.
            lblSymbol.Text = CStr(IIf(msSymbol.Length = 0, TL("Current"), msSymbol))
        End Set
    End Property

    Public Property ShowSaveToLibraryButton() As Boolean
        Get
            Return cmdSaveToLibrary.Visible
        End Get
        Set(ByVal Value As Boolean)
            cmdSaveToLibrary.Visible = Value
        End Set
    End Property

    Public Property ShowSymbolButton() As Boolean
        Get
            Return cmdSymbol.Visible
        End Get
        Set(ByVal Value As Boolean)
            cmdSymbol.Visible = Value
            ' The label hides with the button, so no symbol shows when it cannot be changed.
            lblSymbol.Visible = Value
        End Set
    End Property
#End Region

    Private Function MakeEventArgs() As FormulaBuilderEventArgs
        Dim e As New FormulaBuilderEventArgs
        e.FormulaText = FormulaText
        ' Description is always empty here, and IsDirty covers edits since the last load or Apply.
        e.Description = ""
        e.IsDirty = mbDirty
        e.Symbol = msSymbol
        Return e
    End Function

    Private Sub moEditor_DocumentChanged(ByVal sender As Object, ByVal e As Editor.Document.DocumentEventArgs) Handles moEditor.DocumentChanged
        mbDirty = True
    End Sub

    ''' <summary>
    ''' Compiles the formula as a "Return" statement and shows the compiler's messages, or that it
    ''' compiled. Returns whether it compiled.
    ''' </summary>
    Private Function CheckFormula() As Boolean
        Dim sErrors As String = Nothing
        ' Line breaks become spaces so a multi-line formula compiles as one statement. For
        ' example, "C >" and "O" on two lines become "C > O", then "Return C > O".
        Dim sScript As String = FormulaText.Replace(vbCrLf, " ").Trim
        Dim bRet As Boolean

        ' InStr is 1-based and, with CompareMethod.Text, ignores case, so a formula already
        ' starting with "return" is left alone.
        If InStr(sScript, "Return", CompareMethod.Text) <> 1 Then sScript = "Return " & sScript
        ' Deleting before saving clears any script a previous check left behind. Deleting again
        ' after compiling leaves the check project empty.
        CIDE.DeleteProjectScripts(enuVBACompileProject.enuCompileUserDefined, CHECK_PROJECT)
        CIDE.SaveScript(enumVBAScriptType.Formula, CHECK_PROJECT, CHECK_PROJECT, sScript, True)
        bRet = CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileUserDefined, CHECK_PROJECT, False, False, False, False, Nothing, sErrors)
        CIDE.DeleteProjectScripts(enuVBACompileProject.enuCompileUserDefined, CHECK_PROJECT)

        If bRet Then
            txtMessages.Text = TL("The formula compiled without errors.")
        Else
            ' The compiler's raw error text is turned into readable messages labelled "Formula".
            txtMessages.Text = CIDE.ConvertErrorMsgIntoString(CIDE.GetFailedFileVBAErrorMsg(sErrors), False, True, TL("Formula"))
        End If
        Return bRet
    End Function

    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheck.Click
        CheckFormula()
    End Sub

    Private Sub cmdSymbol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSymbol.Click
        Using frm As New frmSymbolsInput
            frm.Initialize(msSymbol)
            ' The symbol changes only on OK. Going through the property also refreshes lblSymbol.
            If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then Symbol = frm.Symbol
        End Using
    End Sub

    Private Sub cmdSaveToLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveToLibrary.Click
        Dim sName As String = InputBox(TL("Name of the formula:"), TL(LIBRARY_NAME))
        ' An empty or all-blank name, including the empty string InputBox returns on Cancel,
        ' raises no event.
        If sName.Trim.Length = 0 Then Exit Sub
        Dim oArgs As New NamedFormulaEventArgs
        oArgs.NamedFormula = New CNamedFormula
        oArgs.NamedFormula.Name = sName.Trim
        oArgs.NamedFormula.FormulaText = FormulaText
        oArgs.NamedFormula.Description = ""
        ' An empty OldName marks the formula as a new library entry.
        oArgs.OldName = ""
        RaiseEvent SaveToLibraryButtonClick(Me, oArgs)
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        RaiseEvent ApplyButtonClick(Me, MakeEventArgs())
        ' Cleared only after the handlers have run, so they still see IsDirty for the edits being
        ' applied.
        mbDirty = False
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        RaiseEvent OKButtonClick(Me, MakeEventArgs())
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RaiseEvent CancelButtonClick(Me, MakeEventArgs())
    End Sub

    ''' <summary>
    ''' Every caption and tooltip goes through TL. The ampersand in each caption marks its access
    ''' key.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        lblFormula.Text = TL("Formula:")
        cmdSymbol.Text = TL("&Symbol...")
        cmdCheck.Text = TL("C&heck")
        cmdSaveToLibrary.Text = TL("Save to &Library...")
        cmdApply.Text = TL("&Apply")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")

        ToolTip1.SetToolTip(cmdSymbol, TL("Choose the symbol the formula runs on."))
        ToolTip1.SetToolTip(cmdCheck, TL("Compile the formula and show its errors."))
        ToolTip1.SetToolTip(cmdApply, TL("Use the formula and keep editing."))
        ToolTip1.SetToolTip(cmdOK, TL("Use the formula and close."))
        ToolTip1.SetToolTip(cmdCancel, TL("Close without using the formula."))
    End Sub
End Class
