Imports DravoNo
Imports Xunit

Public Class IndicatorLibTests

    ''' <summary>
    ''' xUnit creates the class anew for each test, so these fields are never shared between tests.
    ''' </summary>
    Private ReadOnly moLib As New CIndicatorLib
    Private ReadOnly mafHigh() As Single = {10, 11, 12, 11, 13}
    Private ReadOnly mafLow() As Single = {8, 9, 10, 9, 10}
    Private ReadOnly mafClose() As Single = {9, 10, 11, 10, 12}

    <Fact>
    Public Sub SimpleMovingAverage_ByHand_AndFalseOnASeriesShorterThanThePeriod()
        Dim af() As Single = Nothing
        ' Period 3 over 1 to 5: bar 2 = (1+2+3)/3 = 2, then 3 and 4; the first two bars, before a
        ' full period, stay 0.
        Assert.True(moLib.indSimpleMovAvg(0, 5, New Single() {1, 2, 3, 4, 5}, 3, af))
        Assert.Equal(New Single() {0, 0, 2, 3, 4}, af)
        ' The second argument matches the series length in these calls; two bars are fewer than
        ' the period of 3, and a period of 0 is refused too.
        Assert.False(moLib.indSimpleMovAvg(0, 2, New Single() {1, 2}, 3, af))
        Assert.False(moLib.indSimpleMovAvg(0, 5, New Single() {1, 2, 3, 4, 5}, 0, af))
    End Sub

    <Fact>
    Public Sub ExponentialMovingAverage_ByHand_SeededWithTheFirstSimpleAverage()
        Dim af() As Single = Nothing
        ' alpha = 2/(3+1) = 0.5: seed (2+4+6)/3 = 4, then 4 + 0.5*(8-4) = 6, 6 + 0.5*(12-6) = 9
        Assert.True(moLib.indExpMovAvg(0, 4, New Single() {2, 4, 6, 8, 12}, 3, af))
        ' The bars before the seed stay 0.
        Assert.Equal(New Single() {0, 0, 4, 6, 9}, af)
    End Sub

    <Fact>
    Public Sub WilliamsPercentR_ByHand()
        Dim af() As Single = Nothing
        Assert.True(moLib.indWillR(0, 5, mafHigh, mafLow, mafClose, 3, af))
        ' bar 2: -100*(12-11)/(12-8); bar 3: -100*(12-10)/(12-9); bar 4: -100*(13-12)/(13-9)
        Assert.Equal(0, af(1))
        Assert.Equal(-25.0F, af(2), 4)
        Assert.Equal(-66.6667F, af(3), 3)
        Assert.Equal(-25.0F, af(4), 4)
        ' Two bars cannot fill a period of 3.
        Assert.False(moLib.indWillR(0, 2, New Single() {1, 2}, New Single() {0, 1}, New Single() {1, 1}, 3, af))
    End Sub

    <Fact>
    Public Sub RelativeStrengthIndex_ByHand_WithWilderSmoothing()
        Dim af() As Single = Nothing
        ' changes +2, -1, +3, +1; period 2: avg up (2+0)/2 = 1, down 0.5 -> 66.67;
        ' then up (1*1+3)/2 = 2, down 0.25 -> 88.89; up (2+1)/2 = 1.5, down 0.125 -> 92.31
        Assert.True(moLib.indRelStrengthIndex(0, 5, New Single() {10, 12, 11, 14, 15}, 2, af))
        ' Bar 1 has only one change, fewer than the period of 2, so it stays 0.
        Assert.Equal(0, af(1))
        Assert.Equal(66.667F, af(2), 2)
        Assert.Equal(88.889F, af(3), 2)
        Assert.Equal(92.308F, af(4), 2)
    End Sub

    <Fact>
    Public Sub PeriodFunctions_FalseForAZeroPeriod()
        Dim af() As Single = Nothing, afDown() As Single = Nothing, afOsc() As Single = Nothing
        Dim afData() As Single = {1, 2, 3, 4, 5}
        ' These need a bar more than their period, so the bar count alone lets a period of 0 through.
        Assert.False(moLib.indRelStrengthIndex(0, 5, afData, 0, af))
        Assert.False(moLib.indMomentum(0, 5, afData, 0, af))
        Assert.False(moLib.indMoneyFlowIndex(0, 5, afData, afData, afData, afData, 0, af))
        Assert.False(moLib.indChandeMomentumOscillator(0, 5, 0, afData, af))
        Assert.False(moLib.indVerticalHorizontalFilter(0, 5, afData, 0, af))
        Assert.False(moLib.indDirectionalIndexPlus(0, 5, 0, afData, afData, afData, af))
        Assert.False(moLib.indEaseOfMovement(0, 5, afData, afData, afData, 0, af))
        Assert.False(moLib.indAroonOscillator(0, 5, afData, 0, af, afDown, afOsc))
        ' Among the two-period functions, a zero in either place is refused: here the second for
        ' MACD and the two oscillators, and the first for the five below.
        Assert.False(moLib.indMACD(0, 5, afData, 2, 0, af))
        Assert.False(moLib.indPriceOscillator(0, 5, afData, 2, 0, af))
        Assert.False(moLib.indPercentageVolumeOscillator(0, 5, afData, 2, 0, af))
        Assert.False(moLib.indTrendIntensityIndex(0, 5, afData, 0, 2, af))
        Assert.False(moLib.indVolatilityPriceRatio(0, 5, afData, afData, afData, 0, 2, af))
        Assert.False(moLib.indVolatilityBreakout(0, 5, afData, afData, afData, afData, 0, 2, af))
        Assert.False(moLib.indMassIndex(0, 5, afData, afData, 0, 2, af))
        Assert.False(moLib.indTradingChannelIndex(0, 5, afData, afData, afData, 0, 2, af))
    End Sub

    <Fact>
    Public Sub CleanData_ReplacesGapsWithZeroAndReportsThem()
        ' NaN, the library's FLT_FLOOR value and positive infinity count as gaps; each becomes 0
        ' and the call answers False, while a series with no gap answers True and Nothing answers
        ' False.
        Dim af() As Single = {1, Single.NaN, CIndicatorLib.FLT_FLOOR, Single.PositiveInfinity, 5}
        Assert.False(CIndicatorLib.CleanData(af))
        Assert.Equal(New Single() {1, 0, 0, 0, 5}, af)
        Assert.True(CIndicatorLib.CleanData(af))
        Assert.False(CIndicatorLib.CleanData(Nothing))
    End Sub

End Class
