''' <summary>
''' The throttle's equity trade rules: the lowest price a short is sold at, the widest bid/ask
''' spread (in points or percent), the most shares a trade, trading in increments (or odd lots), and
''' how the choke works (trailing, on ticks, in points).
''' </summary>
Friend Class frmThrottleEquitySettings
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Each rule is a check box that turns it on, with a number box on the same row for its limit
    ''' where the rule takes one.
    ''' </summary>
    Friend WithEvents chkMinShortPrice As CheckBox
    Friend WithEvents numMinShortPrice As NumericUpDown
    Friend WithEvents chkMaxBidAskSpread As CheckBox
    Friend WithEvents numMaxBidAskSpread As NumericUpDown
    Friend WithEvents chkMaxBidAskPercent As CheckBox
    ''' <summary>
    ''' This flag has no number box of its own. The spread limit itself stays in numMaxBidAskSpread.
    ''' </summary>
    Friend WithEvents chkMaxSharesPerTrade As CheckBox
    Friend WithEvents numMaxSharesPerTrade As NumericUpDown
    Friend WithEvents chkTradeInIncrements As CheckBox
    Friend WithEvents numTradeInIncrements As NumericUpDown
    Friend WithEvents chkAllowOddLots As CheckBox
    Friend WithEvents chkTrailingChoke As CheckBox
    Friend WithEvents chkTickChoke As CheckBox
    Friend WithEvents chkChokeInPnts As CheckBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    ''' <summary>
    ''' The choke settings as Initialize received them. GetValues compares against them, so
    ''' Initialize must run first; otherwise they are False and every checked choke box counts as a
    ''' change.
    ''' </summary>
    Private mbTrailingChoke As Boolean
    Private mbTickChoke As Boolean
    Private mbChokeInPnts As Boolean

    Public Sub New()
        ' Rows are 26 pixels apart, and the last one leaves 32. nTop is passed by value, so the
        ' constructor advances it itself: 8 + 8×26 + 32 puts the buttons at 248.
        Dim nTop As Integer = 8
        ' Price and spread limits take two decimals up to 100000; share counts are whole numbers
        ' up to 100000000.
        chkMinShortPrice = AddCheck(nTop) : numMinShortPrice = AddNumber(nTop, 2, 100000) : nTop += 26
        chkMaxBidAskSpread = AddCheck(nTop) : numMaxBidAskSpread = AddNumber(nTop, 2, 100000) : nTop += 26
        chkMaxBidAskPercent = AddCheck(nTop) : nTop += 26
        chkMaxSharesPerTrade = AddCheck(nTop) : numMaxSharesPerTrade = AddNumber(nTop, 0, 100000000) : nTop += 26
        chkTradeInIncrements = AddCheck(nTop) : numTradeInIncrements = AddNumber(nTop, 0, 100000000) : nTop += 26
        chkAllowOddLots = AddCheck(nTop) : nTop += 26
        chkTrailingChoke = AddCheck(nTop) : nTop += 26
        chkTickChoke = AddCheck(nTop) : nTop += 26
        chkChokeInPnts = AddCheck(nTop) : nTop += 32
        cmdOK = New Button
        cmdCancel = New Button
        cmdOK.SetBounds(150, nTop, 75, 25)
        cmdCancel.SetBounds(231, nTop, 75, 25)
        ' The buttons carry their DialogResult, so a click closes the modal dialog with that
        ' result without a Click handler.
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {cmdOK, cmdCancel})
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        ' 248 + 34 gives a client height of 282, leaving 9 pixels below the 25-pixel buttons.
        Me.ClientSize = New Size(316, nTop + 34)
    End Sub

    ''' <summary>
    ''' The check box fills the left column, 200 pixels wide, so the number box at x = 210 on the
    ''' same row clears it.
    ''' </summary>
    Private Function AddCheck(ByVal nTop As Integer) As CheckBox
        Dim chk As New CheckBox
        chk.SetBounds(8, nTop, 200, 22)
        Me.Controls.Add(chk)
        Return chk
    End Function

    ''' <summary>
    ''' Minimum keeps the NumericUpDown default of 0, so no negative limit can be entered.
    ''' </summary>
    Private Function AddNumber(ByVal nTop As Integer, ByVal nDecimals As Integer, ByVal nMax As Decimal) As NumericUpDown
        Dim num As New NumericUpDown
        num.SetBounds(210, nTop, 96, 22)
        num.DecimalPlaces = nDecimals
        num.Maximum = nMax
        Me.Controls.Add(num)
        Return num
    End Function

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Equity Settings")
        chkMinShortPrice.Text = TL("Minimum short price")
        chkMaxBidAskSpread.Text = TL("Maximum bid/ask spread")
        chkMaxBidAskPercent.Text = TL("Spread in percent")
        chkMaxSharesPerTrade.Text = TL("Maximum shares per trade")
        chkTradeInIncrements.Text = TL("Trade in increments of")
        chkAllowOddLots.Text = TL("Allow odd lots")
        chkTrailingChoke.Text = TL("Trailing choke")
        chkTickChoke.Text = TL("Choke on ticks")
        chkChokeInPnts.Text = TL("Choke in points")
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

    Friend Sub Initialize(ByVal bMinShortPrice As Boolean, ByVal fMinShortPrice As Single, ByVal bMaxBidAskSpread As Boolean, ByVal fMaxBidAskSpread As Single, _
                          ByVal bMaxBidAskPercent As Boolean, ByVal bMaxSharesPerTrade As Boolean, ByVal nMaxSharesPerTrade As Integer, _
                          ByVal bTradeInIncrements As Boolean, ByVal nTradeInIncrements As Integer, ByVal bAllowOddLots As Boolean, _
                          ByVal bTrailingChoke As Boolean, ByVal bTickChoke As Boolean, ByVal bChokeInPnts As Boolean)
        chkMinShortPrice.Checked = bMinShortPrice
        ' The NumericUpDown Value setter throws below Minimum, so negatives are raised to 0 first:
        ' −1.5 shows as 0.
        numMinShortPrice.Value = CDec(Math.Max(0, fMinShortPrice))
        chkMaxBidAskSpread.Checked = bMaxBidAskSpread
        numMaxBidAskSpread.Value = CDec(Math.Max(0, fMaxBidAskSpread))
        chkMaxBidAskPercent.Checked = bMaxBidAskPercent
        chkMaxSharesPerTrade.Checked = bMaxSharesPerTrade
        ' The Integer widens to Decimal; with zero decimal places a count like 250 shows as 250.
        numMaxSharesPerTrade.Value = Math.Max(0, nMaxSharesPerTrade)
        chkTradeInIncrements.Checked = bTradeInIncrements
        numTradeInIncrements.Value = Math.Max(0, nTradeInIncrements)
        chkAllowOddLots.Checked = bAllowOddLots
        chkTrailingChoke.Checked = bTrailingChoke
        chkTickChoke.Checked = bTickChoke
        chkChokeInPnts.Checked = bChokeInPnts
        ' Kept apart from the check boxes, so the user's edits do not change what GetValues
        ' compares against.
        mbTrailingChoke = bTrailingChoke
        mbTickChoke = bTickChoke
        mbChokeInPnts = bChokeInPnts
    End Sub

    ''' <summary>The settings as the user left them; bChokeChanged tells whether a choke setting changed.</summary>
    Friend Sub GetValues(ByRef bMinShortPrice As Boolean, ByRef fMinShortPrice As Single, ByRef bMaxBidAskSpread As Boolean, ByRef fMaxBidAskSpread As Single, _
                         ByRef bMaxBidAskPercent As Boolean, ByRef bMaxSharesPerTrade As Boolean, ByRef nMaxSharesPerTrade As Integer, _
                         ByRef bTradeInIncrements As Boolean, ByRef nTradeInIncrements As Integer, ByRef bAllowOddLots As Boolean, _
                         ByRef bTrailingChoke As Boolean, ByRef bTickChoke As Boolean, ByRef bChokeInPnts As Boolean, ByRef bChokeChanged As Boolean)
        bMinShortPrice = chkMinShortPrice.Checked
        fMinShortPrice = CSng(numMinShortPrice.Value)
        bMaxBidAskSpread = chkMaxBidAskSpread.Checked
        fMaxBidAskSpread = CSng(numMaxBidAskSpread.Value)
        bMaxBidAskPercent = chkMaxBidAskPercent.Checked
        bMaxSharesPerTrade = chkMaxSharesPerTrade.Checked
        ' DecimalPlaces is 0, so the value is already whole, and the 100000000 maximum fits in an
        ' Integer.
        nMaxSharesPerTrade = CInt(numMaxSharesPerTrade.Value)
        bTradeInIncrements = chkTradeInIncrements.Checked
        nTradeInIncrements = CInt(numTradeInIncrements.Value)
        bAllowOddLots = chkAllowOddLots.Checked
        bTrailingChoke = chkTrailingChoke.Checked
        bTickChoke = chkTickChoke.Checked
        bChokeInPnts = chkChokeInPnts.Checked
        ' Only the final state counts. Turning the trailing choke off and back on gives False,
        ' while turning it off alone gives True even if the other two are unchanged.
        bChokeChanged = (bTrailingChoke <> mbTrailingChoke) OrElse (bTickChoke <> mbTickChoke) OrElse (bChokeInPnts <> mbChokeInPnts)
    End Sub

End Class
