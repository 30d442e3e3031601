Imports DravoNo

''' <summary>
''' What the program's plain dialogs share: one labelled field a line, and OK and Cancel below them
''' (OK is the Enter key and closes the dialog with DialogResult.OK, Cancel the Escape key).
''' </summary>
Public Module modDialog

    Private Const LINE_HEIGHT As Integer = 30
    Private Const LABEL_WIDTH As Integer = 130
    Private Const FIELD_WIDTH As Integer = 220

    ''' <summary>Puts the label and its field on line nLine (from 0) of the dialog; gives the field.</summary>
    Public Function AddLine(Of T As Control)(ByVal oForm As Form, ByVal sLabel As String, ByVal oField As T, ByVal nLine As Integer) As T
        oForm.Controls.Add(New Label With {.Text = modLocalize.TL(sLabel), .Location = New Drawing.Point(12, 15 + LINE_HEIGHT * nLine), .AutoSize = True})
        oField.Location = New Drawing.Point(12 + LABEL_WIDTH, 12 + LINE_HEIGHT * nLine)
        oField.Width = FIELD_WIDTH
        oForm.Controls.Add(oField)
        Return oField
    End Function

    ''' <summary>Makes oForm a fixed dialog with the caption and OK and Cancel on line nLine.</summary>
    Public Sub AddButtons(ByVal oForm As Form, ByVal sCaption As String, ByVal nLine As Integer)
        Dim cmdOK As New Button With {.Name = "cmdOK", .Text = modLocalize.TL("OK"), .DialogResult = DialogResult.OK, .Location = New Drawing.Point(12 + LABEL_WIDTH + FIELD_WIDTH - 160, 12 + LINE_HEIGHT * nLine), .Width = 75}
        Dim cmdCancel As New Button With {.Name = "cmdCancel", .Text = modLocalize.TL("Cancel"), .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(12 + LABEL_WIDTH + FIELD_WIDTH - 75, 12 + LINE_HEIGHT * nLine), .Width = 75}
        oForm.Controls.Add(cmdOK)
        oForm.Controls.Add(cmdCancel)
        oForm.AcceptButton = cmdOK
        oForm.CancelButton = cmdCancel
        oForm.Text = modLocalize.TL(sCaption)
        oForm.FormBorderStyle = FormBorderStyle.FixedDialog
        oForm.MaximizeBox = False
        oForm.MinimizeBox = False
        oForm.ShowInTaskbar = False
        oForm.StartPosition = FormStartPosition.CenterParent
        oForm.ClientSize = New Drawing.Size(24 + LABEL_WIDTH + FIELD_WIDTH, 12 + LINE_HEIGHT * (nLine + 1))
    End Sub

End Module
