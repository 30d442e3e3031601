Imports DravoNo
Imports Xunit

Public Class CWILLRTests

    ''' <summary>
    ''' Empty subclasses give the tests instances of these bases, whose own members do the work.
    ''' </summary>
    Private Class TestDP
        Inherits CNSDPBase
    End Class

    Private Class TestPlot
        Inherits CSystemPlotExBase
    End Class

    ''' <summary>
    ''' Five daily bars; the second to fourth arrays are the same high, low and close series used by
    ''' hand in IndicatorLibTests, and the last is a flat volume.
    ''' </summary>
    Private Shared Function MakeDP() As CNSDPBase
        Dim oDP As New TestDP
        Dim adDate(4) As Date
        For i As Integer = 0 To 4
            adDate(i) = #1/5/2026#.AddDays(i)
        Next
        oDP.SetBars(adDate, New Single() {9, 10, 11, 10, 12}, New Single() {10, 11, 12, 11, 13}, New Single() {8, 9, 10, 9, 10}, New Single() {9, 10, 11, 10, 12}, New Single() {100, 100, 100, 100, 100})
        Return oDP
    End Function

    <Fact>
    Public Sub EntryFilterData_IsWilliamsPercentR_ForBothSides()
        Dim oInd As New CWILLR
        oInd.ParameterValue(0) = 3
        Dim afLong() As Single = Nothing, afShort() As Single = Nothing, bSeparate As Boolean = True
        Assert.True(oInd.GetEntryFilterData(MakeDP(), New CIndicatorLib, afLong, afShort, bSeparate))
        ' Bars 2 to 4 have a highest high of 13, a lowest low of 9 and a close of 12, so
        ' -100*(13-12)/(13-9) = -25.
        Assert.Equal(-25.0F, afLong(4), 4)
        ' One array serves both sides, and bSeparate False reports that.
        Assert.Same(afLong, afShort)
        Assert.False(bSeparate)
    End Sub

    <Fact>
    Public Sub Plot_DrawsTheSeriesOnAScaleWithLevelsMinus20AndMinus80()
        Dim oInd As New CWILLR
        oInd.ParameterValue(0) = 3
        oInd.LineColor(0) = System.Drawing.Color.Red
        oInd.LineStyle(0) = enuLineStyle.enuLineStyleSolid
        oInd.LineWidth(0) = 2
        Dim oPlot As New TestPlot
        oInd.Plot(MakeDP(), New CIndicatorLib, oPlot, Nothing)
        ' Bar 3 uses bars 1 to 3, with high 12, low 9 and close 10, so -100*(12-10)/(12-9) =
        ' -66.67; the second plot carries the -20 and -80 levels.
        Assert.Equal(2, oPlot.Plots.Count)
        Assert.Equal(-66.6667F, oPlot.Plots(0).Values(3), 3)
        Assert.Equal(2, oPlot.Plots(0).Width)
        Assert.Equal(New Single() {-20, -80}, oPlot.Plots(1).Levels)
    End Sub

    <Fact>
    Public Sub ValidParameters_RefusesPeriodsBelowTwo()
        Dim oInd As New CWILLR
        Dim sErr As String = String.Empty
        oInd.ParameterValue(0) = 1
        ' 2 is the smallest period accepted.
        Assert.False(oInd.ValidParameters(sErr))
        Assert.Equal("Periods cannot be less than two (2).", sErr)
        oInd.ParameterValue(0) = 2
        Assert.True(oInd.ValidParameters(sErr))
    End Sub

    <Fact>
    Public Sub ZeroLagEMA_EntryFilterData_IsTheEMAOfTwiceTheCloseMinusTheLaggedClose()
        Dim oInd As New CZeroLagExpMovAvg
        oInd.ParameterValue(0) = 3
        Dim afLong() As Single = Nothing, afShort() As Single = Nothing, bSeparate As Boolean
        Assert.True(oInd.GetEntryFilterData(MakeDP(), New CIndicatorLib, afLong, afShort, bSeparate))
        ' lag 1: 2C-C[-1] = 11, 12, 9, 14 from bar 1; seed (11+12+9)/3 = 32/3 at bar 3, then + 0.5*(14 - 32/3)
        Assert.Equal(32.0F / 3, afLong(3), 4)
        Assert.Equal(12.3333F, afLong(4), 3)
    End Sub

End Class
