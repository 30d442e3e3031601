Imports DravoNo

''' <summary>Asks for the name under which a template is saved (Save As).</summary>
Public Class frmTemplate
    Inherits DravoNo.frmBase

    Friend WithEvents lblName As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    ''' <summary>
    ''' Builds the dialog in code. The name box sits beside its label, and OK and Cancel are 6
    ''' pixels apart under the right end of the box.
    ''' </summary>
    Public Sub New()
        lblName = New Label
        txtName = New TextBox
        cmdOK = New Button
        cmdCancel = New Button
        lblName.SetBounds(8, 12, 80, 20)
        txtName.SetBounds(90, 10, 200, 21)
        cmdOK.SetBounds(134, 40, 75, 25)
        cmdCancel.SetBounds(215, 40, 75, 25)
        Me.Controls.AddRange(New Control() {lblName, txtName, cmdOK, cmdCancel})
        ' Enter clicks cmdOK, so the name check in cmdOK_Click runs for Enter too. cmdOK has no
        ' DialogResult of its own, so the dialog stays open until the check passes.
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 74)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Template Name")
        lblName.Text = TL("Name")
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>The name typed in.</summary>
    Public Sub GetValues(ByRef sName As String)
        ' Trimmed the same way as in cmdOK_Click, so the caller gets the name that was checked: "
        ' Swing " comes back as "Swing".
        sName = txtName.Text.Trim()
    End Sub

    ''' <summary>A name must be given, and one that a file name can hold.</summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim sName As String = txtName.Text.Trim()
        ' A name of only spaces trims to empty and is refused. A name holding any character from
        ' Path.GetInvalidFileNameChars, such as "a:b", is refused too.
        If sName.Length = 0 OrElse sName.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 Then
            MsgBox(TL("Please enter a template name that can be used as a file name."), MsgBoxStyle.Information, Me.Text)
            ' Leaving without setting DialogResult keeps the dialog open, so the user can correct
            ' the name.
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
