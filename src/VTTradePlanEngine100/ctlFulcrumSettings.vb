Imports DravoNo

''' <summary>
''' The settings of a fulcrum: when it arms and when it trades, how long it stays active and how
''' often it re-activates, whether its position is adjusted, and its fulcrum and trading cushions
''' (amount and unit, ATR periods). The fulcrum editors read the child controls directly.
''' </summary>
Public Class ctlFulcrumSettings
    Inherits DravoNo.ctlBase

    Friend WithEvents lblArmWhen As Label
    Friend WithEvents lstArmWhen As ListBox
    Friend WithEvents lblTradeWhen As Label
    Friend WithEvents lstTradeWhen As ListBox
    Friend WithEvents chkArmWithinZone As CheckBox
    Friend WithEvents optActiveIndefinite As RadioButton
    Friend WithEvents optActivePeriods As RadioButton
    Friend WithEvents txtPeriodsActive As TextBox
    Friend WithEvents lblReActivate As Label
    Friend WithEvents txtReActivateCount As TextBox
    Friend WithEvents chkAdjust As CheckBox
    Friend WithEvents chkFulcrumCushion As CheckBox
    Friend WithEvents txtFulcrumCushion As TextBox
    Friend WithEvents cmbFulcrumCushionUnits As ComboBox
    Friend WithEvents chkTradingCushion As CheckBox
    Friend WithEvents txtTradingCushion As TextBox
    Friend WithEvents cmbTradingCushionUnits As ComboBox
    Friend WithEvents lblATRPeriods As Label
    Friend WithEvents txtATRPeriods As TextBox

    ''' <summary>
    ''' Kept from Initialize. Nothing in this control calls it.
    ''' </summary>
    Private mdelAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter

    Public Sub New()
        lblArmWhen = New Label : lstArmWhen = New ListBox
        lblTradeWhen = New Label : lstTradeWhen = New ListBox
        chkArmWithinZone = New CheckBox
        optActiveIndefinite = New RadioButton : optActivePeriods = New RadioButton : txtPeriodsActive = New TextBox
        lblReActivate = New Label : txtReActivateCount = New TextBox
        chkAdjust = New CheckBox
        chkFulcrumCushion = New CheckBox : txtFulcrumCushion = New TextBox : cmbFulcrumCushionUnits = New ComboBox
        chkTradingCushion = New CheckBox : txtTradingCushion = New TextBox : cmbTradingCushionUnits = New ComboBox
        lblATRPeriods = New Label : txtATRPeriods = New TextBox

        ' The two rule lists sit side by side at the top. Below them are rows for activity,
        ' adjustment and the two cushions, with the ATR periods at the right.
        lblArmWhen.SetBounds(4, 4, 240, 16) : lstArmWhen.SetBounds(4, 22, 240, 34)
        lblTradeWhen.SetBounds(256, 4, 240, 16) : lstTradeWhen.SetBounds(256, 22, 240, 34)
        chkArmWithinZone.SetBounds(4, 60, 240, 20)
        optActiveIndefinite.SetBounds(4, 84, 120, 20) : optActivePeriods.SetBounds(128, 84, 110, 20) : txtPeriodsActive.SetBounds(240, 84, 50, 20)
        lblReActivate.SetBounds(300, 86, 120, 16) : txtReActivateCount.SetBounds(424, 84, 50, 20)
        chkAdjust.SetBounds(4, 108, 240, 20)
        chkFulcrumCushion.SetBounds(4, 132, 130, 20) : txtFulcrumCushion.SetBounds(140, 132, 60, 20) : cmbFulcrumCushionUnits.SetBounds(206, 132, 90, 20)
        chkTradingCushion.SetBounds(4, 156, 130, 20) : txtTradingCushion.SetBounds(140, 156, 60, 20) : cmbTradingCushionUnits.SetBounds(206, 156, 90, 20)
        lblATRPeriods.SetBounds(300, 134, 120, 16) : txtATRPeriods.SetBounds(424, 132, 50, 20)
        ' DropDownList allows only the three listed units, so SelectedIndex stays between 0 and 2
        ' once set.
        For Each cmb As ComboBox In New ComboBox() {cmbFulcrumCushionUnits, cmbTradingCushionUnits}
            cmb.DropDownStyle = ComboBoxStyle.DropDownList
            ' Index i is offset unit i + 1 (ATR, Percent, Points), as the editors read it.
            cmb.Items.AddRange(New Object() {"ATR", "Percent", "Points"})
        Next
        Me.Controls.AddRange(New Control() {lblArmWhen, lstArmWhen, lblTradeWhen, lstTradeWhen, chkArmWithinZone, optActiveIndefinite, optActivePeriods, _
                                            txtPeriodsActive, lblReActivate, txtReActivateCount, chkAdjust, chkFulcrumCushion, txtFulcrumCushion, _
                                            cmbFulcrumCushionUnits, chkTradingCushion, txtTradingCushion, cmbTradingCushionUnits, lblATRPeriods, txtATRPeriods})
        Me.Size = New Size(500, 182)
    End Sub

    Protected Overrides Sub TranslateForm()
        lblArmWhen.Text = TL("Arm when")
        lblTradeWhen.Text = TL("Trade when")
        chkArmWithinZone.Text = TL("Arm within the fulcrum zone")
        optActiveIndefinite.Text = TL("Always active")
        optActivePeriods.Text = TL("Active for bars")
        lblReActivate.Text = TL("Re-activate count")
        chkAdjust.Text = TL("Adjust the position")
        chkFulcrumCushion.Text = TL("Fulcrum cushion")
        chkTradingCushion.Text = TL("Trading cushion")
        lblATRPeriods.Text = TL("ATR periods")
    End Sub

    ''' <summary>Fills the controls from the fulcrum; delAddParam lets a strategy pick its parameters.</summary>
    Public Sub Initialize(ByVal oFulcrum As IFulcrum, ByVal bStrategy As Boolean, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter)
        mdelAddParam = delAddParam
        ' The lists are cleared and refilled on each Initialize, so their texts follow the current
        ' language. Clearing also drops the selection until RefreshValues sets it again.
        For Each lst As ListBox In New ListBox() {lstArmWhen, lstTradeWhen}
            lst.Items.Clear()
            ' Index i is rule i (last trade crosses, bar closes through), as the editors read it.
            lst.Items.Add(TL("The last trade crosses the level"))
            lst.Items.Add(TL("A bar closes through the level"))
        Next
        RefreshValues(oFulcrum)
    End Sub

    Public Sub RefreshValues(ByVal oFulcrum As IFulcrum)
        ' With no fulcrum, the controls keep whatever they held, and the rule lists stay without a
        ' selection after Initialize.
        If oFulcrum Is Nothing Then Exit Sub
        ' The rule's numeric value is used directly as the list index, so it must be 0 or 1. Any
        ' other value makes SelectedIndex throw ArgumentOutOfRangeException.
        lstArmWhen.SelectedIndex = CInt(oFulcrum.ArmedRule)
        lstTradeWhen.SelectedIndex = CInt(oFulcrum.TradeRule)
        chkArmWithinZone.Checked = oFulcrum.ArmWithinZone
        optActiveIndefinite.Checked = oFulcrum.AlwaysActive
        ' Both radios are set explicitly. The change fires optActiveIndefinite_CheckedChanged,
        ' which enables or disables the periods box to match.
        optActivePeriods.Checked = Not oFulcrum.AlwaysActive
        txtPeriodsActive.Text = oFulcrum.PeriodsActive.ToString()
        txtReActivateCount.Text = oFulcrum.ReActivateCount.ToString()
        chkAdjust.Checked = oFulcrum.AdjustPosition
        chkFulcrumCushion.Checked = oFulcrum.FulcrumCushionActive
        txtFulcrumCushion.Text = oFulcrum.FulcrumCushion.ToString()
        ' Maps unit n to index n − 1 and clamps it to 0–2. Unit 1 (ATR) gives 0 and unit 3
        ' (Points) gives 2. A value of 0 or below shows as ATR, and 4 or above shows as Points.
        cmbFulcrumCushionUnits.SelectedIndex = Math.Max(0, Math.Min(2, CInt(oFulcrum.FulcrumCushionUnit) - 1))
        chkTradingCushion.Checked = oFulcrum.TradingCushionActive
        txtTradingCushion.Text = oFulcrum.TradingCushion.ToString()
        cmbTradingCushionUnits.SelectedIndex = Math.Max(0, Math.Min(2, CInt(oFulcrum.TradingCushionUnit) - 1))
        txtATRPeriods.Text = oFulcrum.ATRPeriods.ToString()
    End Sub

    ''' <summary>Whether every number typed in reads as one (bars and counts whole and not negative, cushions not negative).</summary>
    Public Function ValidateInput(ByRef sError As String) As Boolean
        Dim nValue As Integer
        Dim fValue As Single
        ' The periods are checked only when the fulcrum is not always active, matching the
        ' disabled box. For example, "0" or "2.5" fails, and "3" passes.
        If Not optActiveIndefinite.Checked AndAlso (Not Integer.TryParse(txtPeriodsActive.Text, nValue) OrElse nValue < 1) Then
            sError = "The number of bars the fulcrum is active must be a whole number of at least 1."
            Return False
        End If
        If Not Integer.TryParse(txtReActivateCount.Text, nValue) OrElse nValue < 0 Then
            sError = "The re-activate count must be a whole number that is not negative."
            Return False
        End If
        ' Both cushions are checked even when their boxes are unchecked, and they share one
        ' message. For example, "-1" in either fails, and "1.5" passes.
        If Not Single.TryParse(txtFulcrumCushion.Text, fValue) OrElse fValue < 0 OrElse Not Single.TryParse(txtTradingCushion.Text, fValue) OrElse fValue < 0 Then
            sError = "The cushions must be numbers that are not negative."
            Return False
        End If
        ' ATR periods are required to be at least 1 whatever units the cushions use.
        If Not Integer.TryParse(txtATRPeriods.Text, nValue) OrElse nValue < 1 Then
            sError = "The ATR periods must be a whole number of at least 1."
            Return False
        End If
        Return True
    End Function

    Private Sub optActiveIndefinite_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optActiveIndefinite.CheckedChanged
        ' The periods box is disabled while the fulcrum is always active, so only a bar count that
        ' ValidateInput will check can be typed.
        txtPeriodsActive.Enabled = Not optActiveIndefinite.Checked
    End Sub

End Class
