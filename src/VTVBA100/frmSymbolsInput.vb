' A dialog for choosing between the current symbol and a typed one. Initialize sets the option
' buttons and combo text from a starting symbol. Toggling Current enables or disables the combo.
' OK writes the choice into Symbol, using an empty string when Current is selected. TranslateForm
' sets captions and tooltips through TL.
Imports DravoNo

Public Class frmSymbolsInput
    Inherits DravoNo.frmBase
    ''' <summary>
    ''' Backing field for Symbol; cmdOK_Click stores an empty string here when Current is checked.
    ''' </summary>
    Private msSymbol As String


#Region "Properties"


    Public Property Symbol() As String
        Get
            On Error GoTo ErrHandler
            Symbol = msSymbol
            Exit Property
ErrHandler:
            HandleError(False, "Symbol.Get")
        End Get
        Set(ByVal Value As String)
            msSymbol = Value
        End Set
    End Property
#End Region


    Friend Sub Initialize(ByVal sStartSymbol As String)
        ' Nothing is turned into an empty string so the Length test below cannot fail on a null
        ' reference.
        If sStartSymbol Is Nothing Then sStartSymbol = ""
        ' A non-empty start symbol selects Specify and highlights the whole text so that typing
        ' replaces it; for example, "ABC" gives SelectionStart 0 and SelectionLength 3.
        If sStartSymbol.Length > 0 Then
            optEnterSymbol.Checked = True
            cboSymbol.Text = sStartSymbol
            cboSymbol.SelectionStart = 0
            cboSymbol.SelectionLength = sStartSymbol.Length
            cboSymbol.Focus()
        Else
            optCurrent.Checked = True
            cboSymbol.Text = ""
        End If

    End Sub

    Private Sub optCurrent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCurrent.CheckedChanged
        On Error GoTo ErrHandler
        ' This runs on both check and uncheck. The combo is editable only while Current is off,
        ' and its text is reselected for overwriting.
        cboSymbol.Enabled = Not optCurrent.Checked
        cboSymbol.SelectionStart = 0
        cboSymbol.SelectionLength = cboSymbol.Text.Length
        cboSymbol.Focus()
        Exit Sub
ErrHandler:
        HandleError(True, "optCurrent_CheckedChanged")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error GoTo ErrHandler

        ' IIf evaluates both branches, which does no harm here because each branch is a plain
        ' value.
        Me.Symbol = CStr(IIf(optCurrent.Checked, "", cboSymbol.Text))

        Exit Sub
ErrHandler:
        HandleError(True, "cmdOK_Click")
    End Sub


    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Symbol Input")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
        Label1.Text = TL("Enter the symbol you want to run on.")
        Label2.Text = TL("You can also use the following reserved symbols: $INDEX, $SECTOR, $GROUP or $SUBGROUP")
        optCurrent.Text = TL("Current")
        optEnterSymbol.Text = TL("Specify:")

        ToolTip1.SetToolTip(cmdOK, TL("Accept changes to the Symbol."))
        ToolTip1.SetToolTip(cmdCancel, TL("Cancel changes to the Symbol."))
        ToolTip1.SetToolTip(optCurrent, TL("Use the current symbol (default)."))
        ToolTip1.SetToolTip(optEnterSymbol, TL("Specify a specific symbol to use."))

    End Sub
End Class
