' Draws the profit-and-loss profile of a set of positions as percent return on margin across a
' band of underlying prices, as one curve each for the current bar, three intermediate dates and
' the earliest expiration. Initialize stores the inputs, then CalculateProfit fills six
' 101-element arrays that share one index, DetermineScales sizes a pixel rectangle and a symmetric
' user rectangle from those arrays, and Refresh triggers the Paint handler. DrawCurves then layers
' the grid, axes, scale labels, strike and level markers, date legend and the five polylines.
' SizeChanged recomputes only the scales. Until Initialize runs the arrays are Nothing, and both
' scale and draw code exit early.
Imports VTUtility100.modUtility
Imports VTUtility100
Imports DravoNo

Friend Class ctlProfitCurves
    Inherits System.Windows.Forms.UserControl

    Const OFFSET As Integer = 5     '-> Pixels from top and bottom of control that won't be used to draw the curves
                                    '   NOTE: This is necessary only because the hosting window uses panels which
                                    '   appear to correctly overlay the control at the bottom but not at the top. Thus the 
                                    '   OFFSET to avoid the panels.

    Dim LEFTMARGIN As Integer = 0           '-> Additional margin on the left side of the control to show when drawing the dollar gain scale

    '{- Private variables to this control
    Dim moDP As COTDPBase
    ''' <summary>
    ''' Record index in moDP that anchors the analysis; its date becomes the entry date and its ATR
    ''' and close set the price band.
    ''' </summary>
    Dim mnCurrentRec As Integer
    ''' <summary>
    ''' Option legs in this list supply the strikes and the expiration date; the whole list is also
    ''' handed to each CTradeStats call.
    ''' </summary>
    Dim mcolPositions As List(Of CPositionInfo)
    Dim mfCommissionsPerContract As Single
    Dim mfIVMultiplier As Single
    ''' <summary>
    ''' Both levels are plotted as prices on the x axis, as dashed vertical lines, and only when
    ''' greater than zero.
    ''' </summary>
    Dim mfProfitLevel As Single
    Dim mfLossLevel As Single
    ''' <summary>
    ''' When set, the left margin grows to 80 px and DrawPercentScale adds dollar labels computed
    ''' from mdMargin.
    ''' </summary>
    Dim mbDrawDollarGain As Boolean
    ''' <summary>
    ''' Divisor of every percentage in the profit arrays, so changing it rescales all five curves.
    ''' </summary>
    Dim mdMargin As Double

    ''' <summary>
    ''' The x values; index nX of every profit array below is the profit at mafPrice(nX).
    ''' </summary>
    Dim mafPrice() As Single
    Dim mafProfitAtExpiration() As Single
    Dim mafProfitAtCurrentBar() As Single
    Dim mafProfitAtDate1() As Single
    Dim mafProfitAtDate2() As Single
    Dim mafProfitAtDate3() As Single

    ''' <summary>
    ''' Pixel rectangle of the plot area inside the control, rebuilt on every size change.
    ''' </summary>
    Dim mtDevScale As tScale
    ''' <summary>
    ''' Price and percent rectangle; its height is negative, so larger percentages appear higher on
    ''' screen.
    ''' </summary>
    Dim mtUserScale As tScale

    ''' <summary>
    ''' Entry date is the current record's date; dates 1 to 3 fall at quarter points between it and
    ''' mdExpDate.
    ''' </summary>
    Dim mdEntryDate As Date
    Dim mdDate1 As Date
    Dim mdDate2 As Date
    Dim mdDate3 As Date
    Dim mdExpDate As Date
    ''' <summary>
    ''' Passed unchanged into every valuation call.
    ''' </summary>
    Dim mdMultiplierDate As Date
    '}

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' The only method that loads data. Profits are computed before scales because DetermineScales
    ''' reads the arrays CalculateProfit fills; Refresh then repaints at once through the Paint
    ''' handler.
    ''' </summary>
    Friend Sub Initialize(ByVal oDP As COTDPBase, ByVal nCurrentRec As Integer, ByVal colPositions As List(Of CPositionInfo), _
                            ByVal bEditable As Boolean, ByVal fCommissionsPerContract As Single, ByVal fIVMultiplier As Single, _
                            ByVal fLossLevel As Single, ByVal fProfitLevel As Single, ByVal bDrawDollarGain As Boolean, _
                            ByVal dMultiplierDate As Date)
        moDP = oDP
        mcolPositions = colPositions
        mnCurrentRec = nCurrentRec
        mfCommissionsPerContract = fCommissionsPerContract
        mfIVMultiplier = fIVMultiplier
        mfProfitLevel = fProfitLevel
        mfLossLevel = fLossLevel
        mbDrawDollarGain = bDrawDollarGain
        mdMultiplierDate = dMultiplierDate

        CalculateProfit()
        DetermineScales()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Values the positions at 101 evenly spaced prices for five valuation dates, storing each as
    ''' 100 * (value - starting value) / margin.
    ''' </summary>
    Private Sub CalculateProfit()
        '-> Create the profit curve series
        Dim bUseIV As Boolean = (goGlobals.Mode <> enuMode.Backtest)
        Dim nX As Integer

        ' The arrays are resized before the early exits, so they exist with 101 zero entries even
        ' when there is no data.
        ReDim mafPrice(100)
        ReDim mafProfitAtExpiration(100)
        ReDim mafProfitAtCurrentBar(100)
        ReDim mafProfitAtDate1(100)
        ReDim mafProfitAtDate2(100)
        ReDim mafProfitAtDate3(100)

        If moDP Is Nothing Then Exit Sub
        If moDP.NumRec <= 0 Then Exit Sub

        '-> Calculate date for graphing
        mdExpDate = #1/1/1970#
        ' Picks the earliest expiration among option legs; 1/1/1970 marks "not yet set". With legs
        ' expiring in March and April, every curve ends at the March date.
        For nX = 0 To mcolPositions.Count - 1
            If mcolPositions(nX).SymbolType = enuSymbolType.OptionContract Then
                If mcolPositions(nX).Contract.ExpirationDate < mdExpDate OrElse mdExpDate = #1/1/1970# Then
                    mdExpDate = mcolPositions(nX).Contract.ExpirationDate
                End If
            End If
        Next nX

        '-> Calculate extremes for graph
        Dim fAtr As Single = moDP.ATR(mnCurrentRec)
        Dim fMaxStrike As Single
        Dim fMinStrike As Single

        ' fMaxStrike starts at 0, so any positive strike raises it; fMinStrike = 0 is treated as
        ' unset so the first strike seeds it.
        For nX = 0 To mcolPositions.Count - 1
            If mcolPositions(nX).SymbolType = enuSymbolType.OptionContract Then
                If mcolPositions(nX).Contract.StrikePrice > fMaxStrike Then
                    fMaxStrike = mcolPositions(nX).Contract.StrikePrice
                End If
                If mcolPositions(nX).Contract.StrikePrice < fMinStrike Or fMinStrike = 0 Then
                    fMinStrike = mcolPositions(nX).Contract.StrikePrice
                End If
            End If
        Next nX
        ' With no option legs both ends fall back to the current close, so the band centers on the
        ' price.
        If fMinStrike = 0 Then fMinStrike = moDP.Close(mnCurrentRec)
        If fMaxStrike = 0 Then fMaxStrike = fMinStrike

        '-> If no option positions were found, just use one month from current data
        If mdExpDate = #1/1/1970# Then mdExpDate = moDP.Date(mnCurrentRec).AddMonths(1)

        '-> Pick up 10 ATRs beyond in each direction
        fMinStrike = fMinStrike - (10 * fAtr)
        ' Strikes 95 and 105 with an ATR of 2 give a band of 75 to 125.
        fMaxStrike = fMaxStrike + (10 * fAtr)
        ' Keeps the lowest price at 1 or more when the ATR widening would push it to zero or
        ' below.
        If fMinStrike < 1 Then fMinStrike = 1
        fMinStrike = CSng(Math.Round(fMinStrike, 0))
        fMaxStrike = CSng(Math.Round(fMaxStrike, 0))

        '-> Calculate starting value
        Dim dStartValue As Double = CTradeStats.PositionValueAtEntry(mcolPositions)
        Dim fGap As Single = 0
        Dim fSpread As Single = 0
        fSpread = CTradeStats.CalcOptionBidAskSpread(mcolPositions)

        ' The close at this date's record is the reference price passed to every valuation.
        mdEntryDate = moDP.Date(mnCurrentRec)
        mdMargin = CTradeStats.Margin(mcolPositions, 1)

        ' A zero margin becomes 1 so the percentage division below never divides by zero.
        If mdMargin = 0 Then mdMargin = 1
        If dStartValue = 0 Then dStartValue = 1

        Dim nEntryRec As Integer = moDP.FindRecordByDate(mdEntryDate)
        Dim fEntryPrice As Single = moDP.Close(nEntryRec)

        '-> Calculate curvature
        mdDate1 = mdEntryDate.AddDays(CInt(mdExpDate.Subtract(mdEntryDate).TotalDays / 4))
        mdDate2 = mdEntryDate.AddDays(CInt(mdExpDate.Subtract(mdEntryDate).TotalDays / 2))
        mdDate3 = mdEntryDate.AddDays(CInt(mdExpDate.Subtract(mdEntryDate).TotalDays * 3 / 4))

        Dim dProfitValue As Double
        ' Point 0 is the band's low end and point 100 its high end, so each array holds 101
        ' values.
        For nX = 0 To 100

            '-> Calculate price
            mafPrice(nX) = fMinStrike + (((fMaxStrike - fMinStrike) * 1 * nX / 100))
            ' The grid step is a 100th of the range, so point 100 lands on the top. It is also
            ' assigned directly to avoid rounding, which keeps every gap one step wide. With
            ' 75 to 125 the step is 0.5, so point 99 sits at 124.5.
            If nX = 100 Then mafPrice(nX) = fMaxStrike  'If last point, assign it directly

            '-> Calculate value of the strategy at expiration
            dProfitValue = CTradeStats.PositionValueWithIV(mcolPositions, nEntryRec, _
                                                           mfIVMultiplier, mdEntryDate, mdExpDate, mdMultiplierDate, _
                                                           fEntryPrice, mafPrice(nX), mfCommissionsPerContract)

            ' Example: value 1500, start 1000, margin 2000 gives 100 * 500 / 2000 = 25, plotted as
            ' 25%.
            mafProfitAtExpiration(nX) = CSng(100 * (dProfitValue - dStartValue) / mdMargin)

            '-> Calcualte value of the strategy at currentbar
            dProfitValue = CTradeStats.PositionValueWithIV(mcolPositions, nEntryRec, _
                                              mfIVMultiplier, mdEntryDate, mdEntryDate, mdMultiplierDate, _
                                              fEntryPrice, mafPrice(nX), mfCommissionsPerContract)
            ' Valuing on the entry date itself gives the curve for the current bar.
            mafProfitAtCurrentBar(nX) = CSng(100 * (dProfitValue - dStartValue) / mdMargin)

            '-> Calculate value of the strategy at date1
            dProfitValue = CTradeStats.PositionValueWithIV(mcolPositions, nEntryRec, _
                          mfIVMultiplier, mdEntryDate, mdDate1, mdMultiplierDate, _
                          fEntryPrice, mafPrice(nX), mfCommissionsPerContract)
            ' The three dated curves use the same formula with only the valuation date changed.
            mafProfitAtDate1(nX) = CSng(100 * (dProfitValue - dStartValue) / mdMargin)

            '-> Calculate value of the strategy at date2
            dProfitValue = CTradeStats.PositionValueWithIV(mcolPositions, nEntryRec, _
                          mfIVMultiplier, mdEntryDate, mdDate2, mdMultiplierDate, _
                          fEntryPrice, mafPrice(nX), mfCommissionsPerContract)
            mafProfitAtDate2(nX) = CSng(100 * (dProfitValue - dStartValue) / mdMargin)

            '-> Calculate value of the strategy at date3
            dProfitValue = CTradeStats.PositionValueWithIV(mcolPositions, nEntryRec, _
                          mfIVMultiplier, mdEntryDate, mdDate3, mdMultiplierDate, _
                          fEntryPrice, mafPrice(nX), mfCommissionsPerContract)
            mafProfitAtDate3(nX) = CSng(100 * (dProfitValue - dStartValue) / mdMargin)
        Next nX

    End Sub

    ''' <summary>
    ''' Scans all five series for their extremes, pads them, and builds a vertical range centered on
    ''' zero so break-even lies mid-plot.
    ''' </summary>
    Private Sub DetermineScales()
        'REM - Calculate scales for plotting volatility curves
        Dim nScaleMargin As Integer = 50
        Dim nScalePriceMargin As Integer = OFFSET
        Dim nBtm As Single
        Dim nTop As Single

        ' Exits when Initialize has not yet run, which matters because SizeChanged can fire first.
        If mafProfitAtExpiration Is Nothing Then Exit Sub

        ' Reserves room on the left for the dollar labels, which are right-aligned against the
        ' plot's left edge.
        If mbDrawDollarGain Then LEFTMARGIN = 80

        '-> Set up "devices" scaling rectangle
        mtDevScale.fOriginX = (OFFSET + LEFTMARGIN)
        ' nScalePriceMargin equals OFFSET, so the plot starts at y 2 * OFFSET and its height loses 2 *
        ' OFFSET twice. At 148 x 148 without the dollar scale, the plot is 88 wide starting at x 5
        ' and 128 high. The 50 px on the right hold the percent labels.
        mtDevScale.fOriginY = OFFSET + nScalePriceMargin
        mtDevScale.fWidth = Me.Width - (2 * OFFSET) - nScaleMargin - LEFTMARGIN
        mtDevScale.fHeight = Me.Height - (2 * OFFSET) - (2 * nScalePriceMargin)

        '-> Determine graphic scales
        nBtm = mafProfitAtExpiration(0)
        nTop = 0
        For nX As Integer = 0 To mafProfitAtExpiration.Length - 1
            If mafProfitAtExpiration(nX) > nTop Then nTop = mafProfitAtExpiration(nX)
            If mafProfitAtExpiration(nX) < nBtm Then nBtm = mafProfitAtExpiration(nX)
            If mafProfitAtCurrentBar(nX) > nTop Then nTop = mafProfitAtCurrentBar(nX)
            If mafProfitAtCurrentBar(nX) < nBtm Then nBtm = mafProfitAtCurrentBar(nX)
            If mafProfitAtDate1(nX) > nTop Then nTop = mafProfitAtDate1(nX)
            If mafProfitAtDate1(nX) < nBtm Then nBtm = mafProfitAtDate1(nX)
            If mafProfitAtDate2(nX) > nTop Then nTop = mafProfitAtDate2(nX)
            If mafProfitAtDate2(nX) < nBtm Then nBtm = mafProfitAtDate2(nX)
            If mafProfitAtDate3(nX) > nTop Then nTop = mafProfitAtDate3(nX)
            If mafProfitAtDate3(nX) < nBtm Then nBtm = mafProfitAtDate3(nX)
        Next nX

        '-> In case these are all -/+, pad it
        If nBtm > 0 Then
            ' When no curve goes below zero, the bottom is set to -10% so the zero line stays
            ' above the lower edge.
            nBtm = -10
        ElseIf nBtm < -50 Then
            ' Deep losses get 10 points more, smaller ones 20% more: -30 becomes -36, -80 becomes
            ' -90.
            nBtm = nBtm - 10
        Else
            nBtm = nBtm * 1.2F
        End If

        ' Tops above 50 grow by 10%, others by 20%: 40 becomes 48, 80 becomes 88.
        If nTop > 50 Then
            nTop = nTop * 1.1F
        Else
            nTop = nTop * 1.2F
        End If

        '-> Set up user scaling rectangle
        mtUserScale.fOriginX = mafPrice(0)
        ' Top 48 and bottom -36 give an origin of 48 and a height of -96, so the y range runs from
        ' 48 down to -48.
        mtUserScale.fOriginY = Math.Max(nTop, -nBtm)
        ' Width spans the whole price band, so point 0 lands on the plot's left edge and point 100
        ' on its right edge.
        mtUserScale.fWidth = mafPrice(mafPrice.Length - 1) - mafPrice(0)
        mtUserScale.fHeight = -2 * Math.Max(nTop, -nBtm)
    End Sub

    ''' <summary>
    ''' Draws the scales first so the curves sit on top of the grid; curve colors match the date
    ''' legend colors.
    ''' </summary>
    Private Sub DrawCurves(ByVal oGraphics As System.Drawing.Graphics)
        'REM - Draw the volatility curves on the current graphics
        Dim nX As Integer
        Dim fDevX As Single
        Dim fDevY As Single
        Dim aptCurve() As PointF
        ' Stays 0 without dollar labels; otherwise the legend starts 7 px right of the dollar
        ' label area.
        Dim nMarginLeft As Integer

        '-> Validate data of positions
        If mafProfitAtExpiration Is Nothing Then Exit Sub
        If mcolPositions Is Nothing Then Exit Sub
        If mcolPositions.Count = 0 Then Exit Sub

        '-> Calculate left margins based on the sizes of the label
        If mbDrawDollarGain Then nMarginLeft = LEFTMARGIN + 7

        '-> Display scales
        DrawScales(oGraphics)

        '-> Mark strikes of the option positions
        For nX = 0 To mcolPositions.Count - 1
            If mcolPositions(nX).SymbolType = enuSymbolType.OptionContract Then
                ' Only the x result is used; each strike gets a full-height vertical line.
                Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, _
                               mcolPositions.Item(nX).Contract.StrikePrice, 0, _
                               fDevX, fDevY)

                oGraphics.DrawLine(Pens.Black, fDevX, mtDevScale.fOriginY, _
                           fDevX, mtDevScale.fOriginY + mtDevScale.fHeight)
            End If
        Next nX

        '-> Draw max loss level
        Dim pn As Pen

        ' The loss level is mapped as a price on the x axis, like a strike.
        If mfLossLevel > 0 Then
            pn = New Pen(Drawing.Color.Red)
            pn.DashStyle = Drawing2D.DashStyle.Dash

            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, mfLossLevel, _
                               0, fDevX, fDevY)
            oGraphics.DrawLine(pn, fDevX, mtDevScale.fOriginY, fDevX, _
                       mtDevScale.fOriginY + mtDevScale.fHeight)
            pn.Dispose()
            ' Loss label sits at the plot top; the profit label below is 10 px lower so the two do
            ' not overlap.
            oGraphics.DrawString(Format(mfLossLevel, "currency"), Me.Font, _
                               Brushes.Red, fDevX, mtDevScale.fOriginY)
        End If

        '-> Draw max profit level
        If mfProfitLevel > 0 Then
            pn = New Pen(Drawing.Color.DarkGreen)
            pn.DashStyle = Drawing2D.DashStyle.Dash

            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, mfProfitLevel, _
                               0, fDevX, fDevY)
            oGraphics.DrawLine(pn, fDevX, mtDevScale.fOriginY, fDevX, _
                       mtDevScale.fOriginY + mtDevScale.fHeight)
            pn.Dispose()
            oGraphics.DrawString(Format(mfProfitLevel, "currency"), Me.Font, _
                               Brushes.DarkGreen, fDevX, mtDevScale.fOriginY + 10)

        End If

        '-> Display labels of the curves
        oGraphics.DrawString(mdEntryDate.ToString("dd MMM yy"), Me.Font, Brushes.Black, nMarginLeft, 0)
        ' Legend lines stack by font height in the same colors as the curves: black, lime green,
        ' orange, magenta, blue.
        oGraphics.DrawString(mdDate1.ToString("dd MMM yy"), Me.Font, Brushes.LimeGreen, nMarginLeft, Me.Font.Height)
        oGraphics.DrawString(mdDate2.ToString("dd MMM yy"), Me.Font, Brushes.Orange, nMarginLeft, Me.Font.Height * 2)
        oGraphics.DrawString(mdDate3.ToString("dd MMM yy"), Me.Font, Brushes.Magenta, nMarginLeft, Me.Font.Height * 3)

        oGraphics.DrawString(mdExpDate.ToString("dd MMM yy"), Me.Font, Brushes.Blue, nMarginLeft, Me.Font.Height * 4)

        '-> Draw the curves
        '-> Current Profit
        ReDim aptCurve(mafProfitAtCurrentBar.Length - 1)
        ' Each price and profit pair is mapped to pixels, and the output arguments fill the
        ' point's X and Y.
        For nX = 0 To mafProfitAtCurrentBar.Length - 1
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, mafPrice(nX), mafProfitAtCurrentBar(nX), aptCurve(nX).X, aptCurve(nX).Y)
        Next nX
        oGraphics.DrawLines(Pens.Black, aptCurve)

        '-> Date 1 profit curve
        ReDim aptCurve(mafProfitAtDate1.Length - 1)
        For nX = 0 To mafProfitAtDate1.Length - 1
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, mafPrice(nX), mafProfitAtDate1(nX), aptCurve(nX).X, aptCurve(nX).Y)
        Next nX
        oGraphics.DrawLines(Pens.LimeGreen, aptCurve)

        '-> Date 2 profit curve
        ReDim aptCurve(mafProfitAtDate2.Length - 1)
        For nX = 0 To mafProfitAtDate2.Length - 1
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, mafPrice(nX), mafProfitAtDate2(nX), aptCurve(nX).X, aptCurve(nX).Y)
        Next nX
        oGraphics.DrawLines(Pens.Orange, aptCurve)

        '-> Date 3 profit curve
        ReDim aptCurve(mafProfitAtDate3.Length - 1)
        For nX = 0 To mafProfitAtDate3.Length - 1
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, mafPrice(nX), mafProfitAtDate3(nX), aptCurve(nX).X, aptCurve(nX).Y)
        Next nX
        oGraphics.DrawLines(Pens.Magenta, aptCurve)

        '-> Expiration profit curve
        ReDim aptCurve(mafProfitAtExpiration.Length - 1)
        For nX = 0 To mafProfitAtExpiration.Length - 1
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, mafPrice(nX), mafProfitAtExpiration(nX), aptCurve(nX).X, aptCurve(nX).Y)
        Next nX
        oGraphics.DrawLines(Pens.Blue, aptCurve)
    End Sub

    ''' <summary>
    ''' Starts each tick at a twentieth of the range and lets DeterminePriceFormat round it; the
    ''' returned format string is not used here.
    ''' </summary>
    Private Sub DrawScales(ByVal oGraphics As System.Drawing.Graphics)
        Dim fPriceTick As Single
        Dim fPercTick As Single

        '-> Draw the grid
        fPriceTick = Math.Abs(mtUserScale.fWidth / 20)
        ' A band of 75 to 125 gives 2.5, which is rounded up to 5; a height of -96 gives 4.8, also
        ' rounded to 5.
        DeterminePriceFormat(mtUserScale.fWidth, fPriceTick)
        fPercTick = Math.Abs(mtUserScale.fHeight / 20)
        DeterminePriceFormat(mtUserScale.fHeight, fPercTick)

        DrawGrid(oGraphics, fPriceTick, fPercTick)

        '-> Draw axis with the ticks
        DrawAxis(oGraphics, fPriceTick, fPercTick)

        '-> Draw the price (x) scale
        DrawPriceScale(oGraphics, mtUserScale.fOriginX, mtUserScale.fOriginX + mtUserScale.fWidth)

        '-> Draw the percentage (y) scale
        DrawPercentScale(oGraphics, mtUserScale.fOriginY + mtUserScale.fHeight, mtUserScale.fOriginY)

    End Sub

    ''' <summary>
    ''' Draws light gray lines at every price tick and every percent tick, stepping from the low end
    ''' up to the high end.
    ''' </summary>
    Private Sub DrawGrid(ByVal oGraphics As System.Drawing.Graphics, ByVal fPriceTick As Single, ByVal fPercTick As Single)
        Dim fLevel As Single
        Dim fDevY As Single
        Dim fDevX As Single

        '-> Draw Horizontal lines that represent price
        fLevel = mafPrice(0)
        ' Fix snaps the start to a tick multiple: 75 with tick 5 stays 75.
        fLevel = fPriceTick * Fix(fLevel / fPriceTick)
        Do
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, _
                               fLevel, 0, fDevX, fDevY)

            oGraphics.DrawLine(Pens.LightGray, fDevX, mtDevScale.fOriginY, fDevX, _
                                       mtDevScale.fOriginY + mtDevScale.fHeight)
            fLevel = fLevel + fPriceTick
        Loop While fLevel < mafPrice(mafPrice.Length - 1)

        '-> Draw vertical lines that represent percentage
        fLevel = mtUserScale.fOriginY + mtUserScale.fHeight
        ' Fix truncates toward zero, so a bottom of -48 with tick 5 starts at -45, inside the
        ' plot.
        fLevel = fPercTick * Fix(fLevel / fPercTick)
        Do
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, _
                                0, fLevel, fDevX, fDevY)

            oGraphics.DrawLine(Pens.LightGray, mtDevScale.fOriginX, fDevY, mtDevScale.fOriginX + mtDevScale.fWidth, fDevY)
            fLevel = fLevel + fPercTick
        Loop While fLevel < mtUserScale.fOriginY
    End Sub

    ''' <summary>
    ''' Draws the zero-percent line across the plot and the vertical percent axis on its right edge,
    ''' with small ticks on each.
    ''' </summary>
    Private Sub DrawAxis(ByVal oGraphics As System.Drawing.Graphics, ByVal fPriceTick As Single, ByVal fPercTick As Single)
        Dim fLevel As Single
        Dim fDevY As Single
        Dim fDevX As Single

        '-> Draw the axis
        Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, _
                               mafPrice(0), 0, 0, fDevY)
        oGraphics.DrawLine(Pens.Black, mtDevScale.fOriginX, fDevY, mtDevScale.fOriginX + mtDevScale.fWidth, fDevY)
        oGraphics.DrawLine(Pens.Black, mtDevScale.fOriginX + mtDevScale.fWidth, mtDevScale.fOriginY, mtDevScale.fOriginX + mtDevScale.fWidth, mtDevScale.fOriginY + mtDevScale.fHeight)

        '-> Draw the tick marks on the horizontal axis
        fLevel = mafPrice(0)
        fLevel = fPriceTick * Fix(fLevel / fPriceTick)
        Do
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, _
                               fLevel, 0, fDevX, fDevY)
            ' Ticks extend 2 px above and below the zero line at each price multiple.
            oGraphics.DrawLine(Pens.Black, fDevX, fDevY - 2, fDevX, fDevY + 2)
            fLevel = fLevel + fPriceTick
        Loop While fLevel < mafPrice(mafPrice.Length - 1)

        'REM - Draw the tick marks on the vertical axis
        fLevel = mtUserScale.fOriginY + mtUserScale.fHeight
        fLevel = fPercTick * Fix(fLevel / fPercTick)
        Do
            Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, _
                                0, fLevel, fDevX, fDevY)
            ' Percent ticks stick 2 px out to the right of the vertical axis.
            oGraphics.DrawLine(Pens.Black, mtDevScale.fOriginX + mtDevScale.fWidth, fDevY, mtDevScale.fOriginX + mtDevScale.fWidth + 2, fDevY)
            fLevel = fLevel + fPercTick
        Loop While fLevel < mtUserScale.fOriginY
    End Sub

    ''' <summary>
    ''' Fits as many currency labels as the plot width allows, rounds their spacing, and walks down
    ''' from the largest multiple at or below fMax.
    ''' </summary>
    Private Sub DrawPriceScale(ByVal oGraphics As System.Drawing.Graphics, ByVal fMin As Single, ByVal fMax As Single)
        'REM - Draw Price Scale on the X axis
        Dim fWidth As Single
        Dim fPriceDiff As Single
        Dim fLevel As Single
        Dim fDevY As Single
        Dim fDevX As Single
        Dim nNumLabels As Integer
        Dim sFormat As System.Drawing.StringFormat
        Dim sPriceFormat As String

        sFormat = New System.Drawing.StringFormat

        '-> Calculate width and spacing between labels
        fWidth = oGraphics.MeasureString(Format(fMax, "currency"), Me.Font).Width
        ' If the widest label measures 45 px across an 88 px plot, 88 / 49.5 rounds to 2 labels; a
        ' band of 75 to 125 then gives a step of 25, rounded to 50, so one label is drawn, at
        ' $100.
        nNumLabels = CInt(mtDevScale.fWidth / (fWidth * 1.1))
        If nNumLabels < 1 Then Exit Sub

        sFormat.Alignment = StringAlignment.Center

        '-> Determine graphics parameters
        fPriceDiff = (fMax - fMin) / nNumLabels
        sPriceFormat = DeterminePriceFormat(fMax, fPriceDiff)

        '-> Make sure current level is dividable by PriceDiff
        fLevel = fPriceDiff * Fix(fMax / fPriceDiff)

        '-> Draw the labels and the tick marks
        If (fLevel - fPriceDiff) < fLevel AndAlso fMax > fMin Then
            ' The quarter-step tolerance stops the walk before placing a label right at the low
            ' edge.
            Do While (fLevel - fPriceDiff / 4) > fMin
                Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, _
                                   fLevel, 0, fDevX, fDevY)
                ' Labels whose centered text would pass the plot's right edge are skipped.
                If (fDevX + fWidth / 2) < (mtDevScale.fOriginX + mtDevScale.fWidth) Then
                    oGraphics.DrawString(Format(fLevel, "currency"), Me.Font, Brushes.Black, fDevX, fDevY + 4, sFormat)
                    oGraphics.DrawLine(Pens.Black, fDevX, fDevY - 4, fDevX, fDevY + 4)
                End If
                fLevel = fLevel - fPriceDiff
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Same downward walk as DrawPercentScale's price counterpart, spacing labels two text heights
    ''' apart on the right edge, plus dollar labels on the left when enabled.
    ''' </summary>
    Private Sub DrawPercentScale(ByVal oGraphics As System.Drawing.Graphics, ByVal fMin As Single, ByVal fMax As Single)
        Dim fHeight As Single
        Dim fPercDiff As Single
        Dim fLevel As Single
        Dim fDevY As Single
        Dim fDevX As Single
        Dim nNumLabels As Integer
        Dim sFormat As System.Drawing.StringFormat
        Dim sFormat2 As StringFormat
        Dim sPercFormat As String

        sFormat = New System.Drawing.StringFormat
        sFormat2 = New System.Drawing.StringFormat

        '-> Calculate height and spacing between labels
        fHeight = oGraphics.MeasureString(Format(fMax / 100, "0.0%"), Me.Font).Height
        nNumLabels = CInt(mtDevScale.fHeight / (fHeight * 2))
        If nNumLabels < 1 Then Exit Sub

        sFormat.LineAlignment = StringAlignment.Center
        sFormat2.LineAlignment = StringAlignment.Center
        sFormat2.Alignment = StringAlignment.Far

        '-> Determine graphics parameters
        fPercDiff = (fMax - fMin) / nNumLabels
        ' The range is symmetric around zero, so the format is chosen from the larger magnitude.
        sPercFormat = DeterminePriceFormat(Math.Max(Math.Abs(fMax), Math.Abs(fMin)), fPercDiff)

        '-> Make sure current level is dividable by PriceDiff
        fLevel = fPercDiff * Fix(fMax / fPercDiff)

        '-> Draw the labels and the tick marks
        If (fLevel - fPercDiff) < fLevel AndAlso fMax > fMin Then
            Do While (fLevel - fPercDiff / 4) > fMin
                Call CUtility.ScaleCoordinates(mtUserScale, False, mtDevScale, False, _
                                0, fLevel, fDevX, fDevY)
                ' Levels are already percentages, so dividing by 100 before the percent format
                ' shows 25 as 25.0%.
                oGraphics.DrawString(Format(fLevel / 100, "0.0%"), Me.Font, _
                                    Brushes.Black, mtDevScale.fOriginX + mtDevScale.fWidth + 6, fDevY, sFormat)
                oGraphics.DrawLine(Pens.Black, mtDevScale.fOriginX + mtDevScale.fWidth, _
                                    fDevY, mtDevScale.fOriginX + mtDevScale.fWidth + 4, fDevY)

                '-> If requested, show dollar amount on the left part of the chart
                If mbDrawDollarGain Then
                    ' Converts the level back to dollars: margin 2000 at 25% shows $500.
                    oGraphics.DrawString(Format(mdMargin * fLevel / 100, "currency"), Me.Font, _
                                    Brushes.Black, mtDevScale.fOriginX - 2, fDevY, sFormat2)
                End If
                fLevel = fLevel - fPercDiff
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Rounds a tick step up to 2, 5 or 10 times a power of ten through the ByRef argument and
    ''' returns a number format with matching decimals.
    ''' </summary>
    Private Function DeterminePriceFormat(ByVal fMax As Single, ByRef fPriceDiff As Single) As String
        '-> Adjust PriceDiff to be simpler to handle
        Dim nCeiling As Integer
        Dim sFormat As String

        ' A step of zero or less is left unchanged and gets a plain integer format.
        If fPriceDiff <= 0 Then
            DeterminePriceFormat = "0"
            Exit Function
        End If

        If fPriceDiff < 1 Or fPriceDiff > 10 Then
            nCeiling = CInt(Fix(Math.Log10(fPriceDiff)))
            ' Fix truncates toward zero, so steps below 1 need one more step down: 0.37 gives
            ' -0.43, then 0, then -1, scaling to 3.7 and rounding to 0.5 with format "0.0".
            If nCeiling <= 0 Then nCeiling = nCeiling - 1
            fPriceDiff = fPriceDiff / (10 ^ nCeiling)
        End If

        ' One decimal place for each negative power of ten.
        sFormat = TIIf(nCeiling < 0, "0." & New String("0"c, Math.Abs(nCeiling)), "0")

        '-> Adjust PriceDiff and decimals, amount is proportioned
        If fPriceDiff < 2 Then
            fPriceDiff = 2 * (10 ^ nCeiling)
        ElseIf fPriceDiff >= 2 And fPriceDiff < 5 Then
            fPriceDiff = 5 * (10 ^ nCeiling)
        Else
            fPriceDiff = 10 * (10 ^ nCeiling)
            ' Rounding up to ten times the power needs one decimal fewer, so 0.07 becomes 0.1 with
            ' format "0.0".
            sFormat = TIIf(nCeiling + 1 < 0, "0." & New String("0"c, Math.Abs(nCeiling + 1)), "0")
        End If

        ' Integer parts longer than five digits get a grouping pattern in front of the format.
        If Len(Format(Fix(fMax), "0")) > 5 Then
            sFormat = "#,###,###,###,##" & sFormat
        End If

        '-> Set priceformat
        DeterminePriceFormat = sFormat
    End Function

    ''' <summary>
    ''' Resizing changes only the pixel rectangle, so the profit arrays are kept and just the scales
    ''' are rebuilt; exceptions that pass the filter are logged instead of propagating.
    ''' </summary>
    Private Sub ctlProfitCurves_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Dim sErrorText As String = String.Empty

        Try
            DetermineScales()
            Me.Refresh()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sErrorText)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorText, True)

        End Try
    End Sub

    ''' <summary>
    ''' Painting goes through DrawCurves with the same filtered logging, so a drawing failure is
    ''' logged instead of propagating.
    ''' </summary>
    Private Sub ctlProfitCurves_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim sErrorText As String = String.Empty

        Try
            DrawCurves(e.Graphics)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sErrorText)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorText, True)

        End Try
    End Sub
End Class
