Namespace Global.VTBrokerageUI100

    ''' <summary>
    ''' A small window that tells the user of a trade event (an order that failed, orders that
    ''' remain) and closes itself after the seconds it is given.
    ''' </summary>
    Public Class frmAlert
        Inherits DravoNo.frmBase

        Friend WithEvents lblMessage As Label
        Friend WithEvents cmdOK As Button
        Private WithEvents moCloseTimer As Timer

        Public Sub New()
            lblMessage = New Label
            cmdOK = New Button
            moCloseTimer = New Timer
            lblMessage.SetBounds(10, 10, 360, 70)
            cmdOK.SetBounds(150, 88, 80, 25)
            Me.Controls.AddRange(New Control() {lblMessage, cmdOK})
            Me.AcceptButton = cmdOK
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.TopMost = True
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(380, 120)
        End Sub

        Protected Overrides Sub TranslateForm()
            cmdOK.Text = TL("OK")
        End Sub

        ''' <summary>Shows the title and message; the window closes after nSeconds (0: stays until closed).</summary>
        Public Sub ShowAlert(ByVal sTitle As String, ByVal sMessage As String, ByVal nSeconds As Integer)
            Me.Text = sTitle
            lblMessage.Text = sMessage
            If nSeconds > 0 Then
                moCloseTimer.Interval = nSeconds * 1000
                moCloseTimer.Start()
            End If
            Me.Show()
        End Sub

        Private Sub moCloseTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles moCloseTimer.Tick
            moCloseTimer.Stop()
            Me.Close()
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Me.Close()
        End Sub

    End Class

End Namespace
