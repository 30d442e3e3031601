''' <summary>The window that shows an error that a caller of LogError asked the user to see.</summary>
Friend Class frmError
    Inherits Windows.Forms.Form

    ''' <summary>
    ''' Builds the window in code: the error number and description go in a read-only scrolling box,
    ''' above an OK button that closes the window.
    ''' </summary>
    Public Sub New(ByVal nErrorNr As Integer, ByVal sDescription As String)
        Dim txtError As New Windows.Forms.TextBox
        Dim cmdOK As New Windows.Forms.Button
        Text = modGlobalConstants.PRODUCT_NAME & " Error"
        ClientSize = New Drawing.Size(420, 160)
        txtError.Multiline = True
        txtError.ReadOnly = True
        txtError.ScrollBars = Windows.Forms.ScrollBars.Vertical
        txtError.Dock = Windows.Forms.DockStyle.Fill
        txtError.Text = "Error " & nErrorNr & ": " & sDescription
        cmdOK.Text = "OK"
        cmdOK.Dock = Windows.Forms.DockStyle.Bottom
        AddHandler cmdOK.Click, Sub() Close()
        ' The text box is added before the button, so it docks last and its Fill takes only the
        ' space left above the bottom-docked button.
        Controls.Add(txtError)
        Controls.Add(cmdOK)
        AcceptButton = cmdOK
    End Sub

End Class
