Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' The data vendor's reader of a database download (outside code, not in the repository); a
''' batch symbol's download status (CBatchDownload) has a place for one. Nothing implements it.
''' </summary>
Public Interface IOmniDBDownload
End Interface

''' <summary>What one symbol's download brought: its number of bars.</summary>
Public Structure TypeDownloadStream
    Public nNumBars As Integer
End Structure

''' <summary>A symbol of a batch download and the date its download starts from.</summary>
Public Structure TypeBatchDownloadSymbol
    Public tSymbol As TypeSymbol
    Public dStartDate As Date
End Structure

''' <summary>The data vendor's user, password and time-out (CBatchDownload.EditSettings).</summary>
Friend Class frmOmniDataSettings
    Inherits frmBase

    Private ReadOnly txtUser As New TextBox
    Private ReadOnly txtPassword As New TextBox
    Private ReadOnly txtTimeOut As New TextBox

    Public Sub New()
        Dim oTable As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        txtPassword.UseSystemPasswordChar = True
        For Each oRow As KeyValuePair(Of String, Control) In New KeyValuePair(Of String, Control)() {
                New KeyValuePair(Of String, Control)("User:", txtUser), New KeyValuePair(Of String, Control)("Password:", txtPassword),
                New KeyValuePair(Of String, Control)("Time-out (seconds):", txtTimeOut)}
            oTable.Controls.Add(New Label With {.Text = oRow.Key, .AutoSize = True, .Anchor = AnchorStyles.Left})
            oRow.Value.Width = 180
            oTable.Controls.Add(oRow.Value)
        Next
        oTable.Controls.Add(cmdOK)
        oTable.Controls.Add(cmdCancel)
        Controls.Add(oTable)
        Text = "Data Feed Settings"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Drawing.Size(340, 150)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL(Text)
    End Sub

    Public Property User() As String
        Get
            Return txtUser.Text
        End Get
        Set(ByVal value As String)
            txtUser.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property

    Public Property TimeOut() As String
        Get
            Return txtTimeOut.Text
        End Get
        Set(ByVal value As String)
            txtTimeOut.Text = value
        End Set
    End Property
End Class
