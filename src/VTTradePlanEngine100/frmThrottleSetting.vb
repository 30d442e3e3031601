''' <summary>Asks for one throttle limit (a margin or choke percent) between its bounds.</summary>
Friend Class frmThrottleSetting
    Inherits DravoNo.frmBase

    Friend WithEvents lblSetting As Label
    Friend WithEvents numValue As NumericUpDown
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    Public Sub New()
        lblSetting = New Label
        numValue = New NumericUpDown
        cmdOK = New Button
        cmdCancel = New Button
        lblSetting.SetBounds(8, 12, 110, 20)
        numValue.SetBounds(120, 10, 90, 21)
        ' Two decimal places allow a percent such as 12.25. The value is kept as Decimal and
        ' returned as Single by GetValue.
        numValue.DecimalPlaces = 2
        cmdOK.SetBounds(54, 42, 75, 25)
        cmdCancel.SetBounds(135, 42, 75, 25)
        ' With these results, ShowDialog returns OK or Cancel from the buttons. Enter and Escape
        ' act through AcceptButton and CancelButton.
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lblSetting, numValue, cmdOK, cmdCancel})
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(220, 76)
    End Sub

    Protected Overrides Sub TranslateForm()
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>The setting's name, its value, and the lowest and highest value it may take.</summary>
    Friend Sub Initialize(ByVal sSetting As String, ByVal fValue As Single, ByVal fMin As Single, ByVal fMax As Single)
        Me.Text = TL(sSetting)
        lblSetting.Text = TL(sSetting)
        ' The bounds are ordered first, so they may be passed either way round. Both are set
        ' before the value, because NumericUpDown rejects a value outside its range.
        numValue.Minimum = CDec(Math.Min(fMin, fMax))
        numValue.Maximum = CDec(Math.Max(fMin, fMax))
        ' The value is clamped into the bounds: with fMin 0 and fMax 100, 150 shows as 100 and -5
        ' as 0.
        numValue.Value = CDec(Math.Min(Math.Max(fValue, fMin), fMax))
    End Sub

    Friend Function GetValue() As Single
        Return CSng(numValue.Value)
    End Function

End Class
