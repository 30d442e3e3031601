Imports C1.Win.C1TrueDBGrid

''' <summary>
''' Lets the user choose which of a grid's columns are shown: one tick per column, OK or Cancel.
''' After OK, GetValue(name) tells the choice for a column; with bApplyToGrid the dialog also shows
''' and hides the grid's columns itself.
''' </summary>
Public Class frmConfigureGrid
    Inherits Form

    Private WithEvents lstColumns As New CheckedListBox
    Private WithEvents cmdOK As New Button
    Private WithEvents cmdCancel As New Button
    Private moGrid As C1TrueDBGrid
    Private mbApplyToGrid As Boolean

    Public Sub New()
        Me.Text = DravoNo.modLocalize.TL("Configure Grid")
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Drawing.Size(260, 320)

        lstColumns.CheckOnClick = True
        lstColumns.SetBounds(8, 8, 244, 268)
        cmdOK.Text = DravoNo.modLocalize.TL("OK")
        cmdOK.SetBounds(96, 286, 75, 25)
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.Text = DravoNo.modLocalize.TL("Cancel")
        cmdCancel.SetBounds(177, 286, 75, 25)
        cmdCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lstColumns, cmdOK, cmdCancel})
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
    End Sub

    ''' <summary>Lists oGrid's columns, ticked where shown.</summary>
    Public Sub Initialize(ByVal oGrid As C1TrueDBGrid, ByVal bApplyToGrid As Boolean)
        moGrid = oGrid
        mbApplyToGrid = bApplyToGrid
        lstColumns.Items.Clear()
        For Each oColumn As C1DisplayColumn In oGrid.Splits(0).DisplayColumns
            lstColumns.Items.Add(oColumn.Name, oColumn.Visible)
        Next
    End Sub

    ''' <summary>Whether the column sName is to be shown; a column the dialog did not list stays shown.</summary>
    Public Function GetValue(ByVal sName As String) As Boolean
        Dim nIndex As Integer = lstColumns.Items.IndexOf(sName)
        If nIndex < 0 Then Return True
        Return lstColumns.GetItemChecked(nIndex)
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If Not mbApplyToGrid Then Exit Sub
        For Each oColumn As C1DisplayColumn In moGrid.Splits(0).DisplayColumns
            oColumn.Visible = GetValue(oColumn.Name)
        Next
    End Sub

End Class
