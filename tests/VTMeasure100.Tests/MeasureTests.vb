Imports DravoNo
Imports VTMeasure100
Imports Xunit

Public Class MeasureTests

    Private Class TestDP
        Inherits CNSDPBase
    End Class

    ''' <summary>
    ''' Every price field gets the same series, one bar per day.
    ''' </summary>
    Private Shared Function MakeDP(ByVal afClose() As Single) As CNSDPBase
        Dim oDP As New TestDP
        Dim adDate(afClose.Length - 1) As Date
        For i As Integer = 0 To afClose.Length - 1
            adDate(i) = #1/5/2026#.AddDays(i)
        Next
        oDP.SetBars(adDate, afClose, afClose, afClose, afClose, afClose)
        Return oDP
    End Function

    <Fact>
    Public Sub Trend_TransformsAboveAndBelowItsThresholds()
        ' Parameter 0 is the NumBars look-back: a bar's value is 100*(close - the close NumBars
        ' earlier)/that earlier close.
        Dim oMeasure As New CMeasureTrend
        oMeasure.Parameter(0) = 2
        Dim oDP As CNSDPBase = MakeDP(New Single() {10, 11, 12, 13, 9})
        ' Transform writes its outputs into these; fGhost is checked only when the fourth argument
        ' asks for it.
        Dim fValue, fGhost As Single

        ' bar 2: 100*(12-10)/10 = 20, above the positive threshold
        Assert.True(oMeasure.Transform(oDP, Nothing, 2, False, Nothing, fValue, fGhost))
        Assert.Equal(20.0F, fValue, 4)
        Assert.True(fValue > oMeasure.PositiveThreshold)

        ' bar 4: 100*(9-12)/12 = -25, below the negative threshold; the ghost is bar 3: 100*(13-11)/11
        Assert.True(oMeasure.Transform(oDP, Nothing, 4, True, Nothing, fValue, fGhost))
        Assert.Equal(-25.0F, fValue, 4)
        Assert.True(fValue < oMeasure.NegativeThreshold)
        Assert.Equal(18.1818F, fGhost, 3)

        ' a bar without NumBars bars before it has no value
        Assert.False(oMeasure.Transform(oDP, Nothing, 1, False, Nothing, fValue, fGhost))
        Assert.Equal("Trend", oMeasure.DisplayName)
    End Sub

    <Fact>
    Public Sub Trend_TransformAllFillsEveryBarFromNumBarsOn()
        Dim oMeasure As New CMeasureTrend
        oMeasure.Parameter(0) = 2
        Dim afValues() As Single = Nothing
        ' TransformAll writes one value per bar into afValues; bars 0 and 1 lack two earlier bars
        ' and stay 0.
        Assert.True(oMeasure.TransformAll(MakeDP(New Single() {10, 11, 12, 13, 9}), Nothing, afValues))
        Assert.Equal(20.0F, afValues(2), 4)
        Assert.Equal(18.1818F, afValues(3), 3)
        Assert.Equal(-25.0F, afValues(4), 4)
        Assert.Equal(0.0F, afValues(1))
        ' The call leaves the parameter as it was set.
        Assert.Equal(2.0F, oMeasure.Parameter(0))
        ' One bar cannot cover a look-back of 2.
        Assert.False(oMeasure.TransformAll(MakeDP(New Single() {10}), Nothing, afValues))
    End Sub

End Class
