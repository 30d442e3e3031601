Imports C1.Win.C1TrueDBGrid

''' <summary>
''' A larger view of a stop's parameters: the same rows as the editor's grid, edited with the
''' editor's own handlers so that an edit here is checked and kept the same way.
''' </summary>
Friend Class frmStopParameters
    Inherits DravoNo.frmBase

    Friend WithEvents tdbParams As C1TrueDBGrid
    Friend WithEvents cmdClose As Button

    Public Sub New()
        tdbParams = New C1TrueDBGrid
        cmdClose = New Button
        tdbParams.SetBounds(8, 8, 420, 260)
        tdbParams.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        cmdClose.SetBounds(353, 276, 75, 25)
        cmdClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdClose.DialogResult = DialogResult.OK
        Me.Controls.AddRange(New Control() {tdbParams, cmdClose})
        Me.AcceptButton = cmdClose
        Me.CancelButton = cmdClose
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(436, 309)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Stop Parameters")
        cmdClose.Text = TL("Close")
    End Sub

    ''' <summary>Shows the rows of dvParams and hands the grid's edits and clicks to the editor's handlers.</summary>
    Friend Sub Initialize(ByVal dvParams As DataView, ByVal delBeforeColUpdate As BeforeColUpdateEventHandler, _
                          ByVal delAfterColUpdate As ColEventHandler, ByVal delMouseUp As MouseEventHandler)
        tdbParams.DataSource = dvParams
        AddHandler tdbParams.BeforeColUpdate, delBeforeColUpdate
        AddHandler tdbParams.AfterColUpdate, delAfterColUpdate
        AddHandler tdbParams.MouseUp, delMouseUp
    End Sub

End Class
