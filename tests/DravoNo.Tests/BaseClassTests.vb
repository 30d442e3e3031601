Imports Xunit

''' <summary>
''' Each nested class below inherits its base without adding anything, so every assertion exercises
''' the inherited behaviour alone.
''' </summary>
Public Class BaseClassTests

    Private Class CSeries
        Inherits CNSDPBase
    End Class

    Private Class CPointsStop
        Inherits CStopBase
    End Class

    ' Monday 4 to Tuesday 12 March 2024, seven trading days.
    Private Shared Function MakeSeries() As CSeries
        Dim oDP As New CSeries
        Dim adDate() As Date = {#3/4/2024#, #3/5/2024#, #3/6/2024#, #3/7/2024#, #3/8/2024#, #3/11/2024#, #3/12/2024#}
        oDP.Symbol = "XYZ"
        ' The arrays go in as dates, opens, highs, lows, closes and volumes, which is the order
        ' the assertions read them back in. The last close of 12 falls below every earlier low, so
        ' a close-price stop can fire on 12 March.
        oDP.SetBars(adDate, New Single() {10, 11, 12, 13, 14, 15, 16}, New Single() {11, 12, 13, 14, 15, 16, 17}, _
                    New Single() {9, 10, 11, 12, 13, 14, 15}, New Single() {10.5, 11.5, 12.5, 13.5, 14.5, 15.5, 12}, _
                    New Single() {100, 100, 100, 100, 100, 200, 200})
        Return oDP
    End Function

    <Fact>
    Public Sub Series_ReadsBackByRecordArrayAndDate()
        Dim oDP As CSeries = MakeSeries()
        Assert.Equal(7, oDP.NumRec)
        Assert.Equal(12.5F, oDP.Close(2))
        Assert.Equal(oDP.High(4), oDP.ArrHigh(4))
        Assert.Equal(#3/7/2024#, oDP.Date(3))
        ' A date with no bar resolves to the last bar on or before it. A date before the first bar
        ' gives -1.
        Assert.Equal(3, oDP.FindRecordByDate(#3/7/2024#))
        Assert.Equal(4, oDP.FindRecordByDate(#3/10/2024#))        ' Sunday: the Friday before
        Assert.Equal(-1, oDP.FindRecordByDate(#3/1/2024#))
        ' TBO counts trading days rather than calendar days, so the weekend between bars 4 and 5
        ' adds only one.
        Assert.Equal(oDP.TBO(4) + 1, oDP.TBO(5))                   ' Friday to Monday is one trading day
        Assert.Equal(#3/11/2024#, oDP.ConvertTBOToDate(oDP.TBO(5), enuPeriodicity.enuPeriodDaily, 1))
        ' Stepping one trading day back from Monday's TBO finds Friday's record, index 4.
        Assert.Equal(4, oDP.FindRecordByTBO(oDP.TBO(5) - 1))
    End Sub

    <Fact>
    Public Sub Series_WeeklyFromDailyJoinsEachWeeksBars()
        ' The first week, 4 to 8 March, joins bars 0 to 4. Its open is bar 0's 10, its high is the
        ' largest of 11 to 15, its close is bar 4's 14.5 and its volume is 5 × 100. The second
        ' week joins bars 5 and 6, so its low is the smaller of 14 and 15.
        Dim oWeekly As CNSDPBase = MakeSeries().GetDP(enuDPConfirmation.enuDPConfirmationTimeFrame, enuPeriodicity.enuPeriodWeekly, 1)
        Assert.Equal(2, oWeekly.NumRec)
        Assert.Equal(10.0F, oWeekly.Open(0))
        Assert.Equal(15.0F, oWeekly.High(0))
        Assert.Equal(14.5F, oWeekly.Close(0))
        Assert.Equal(500.0F, oWeekly.Volume(0))
        Assert.Equal(14.0F, oWeekly.Low(1))
        ' A finer periodicity than the daily source cannot be built from it, and the result is
        ' Nothing.
        Assert.Null(MakeSeries().GetDP(enuDPConfirmation.enuDPConfirmationTimeFrame, enuPeriodicity.enuPeriodMinutes, 1))
    End Sub

    <Fact>
    Public Sub Stop_ExitsOnTheFirstBarThatReachesItsLevel()
        Dim oStop As New CPointsStop
        Dim tExit As INSStops.TypeExitInfo
        oStop.ParameterValue(0) = 2.5F
        ' nExitBar is both input and output. When no exit is found it keeps the value set here, as
        ' the next assertions show.
        tExit.nExitBar = 6                                           ' the bar to test up to
        ' The stop level lies 2.5 below the entry price: 14.5 − 2.5 = 12.
        oStop.CalculateExit(True, MakeSeries(), Nothing, 4, 14.5F, False, Nothing, Nothing, Nothing, tExit)
        Assert.Equal(12.0F, tExit.fCurrentLossLevel)
        Assert.Equal(enuStops.STOPS_NOT_USED, tExit.nSigExit)        ' lows 14 and 15 after the entry stay above
        Assert.Equal(6, tExit.nExitBar)
        oStop.UseClosePrice = True
        tExit.nExitBar = 5
        ' Entering at 15.5 on bar 5 puts the level at 15.5 − 2.5 = 13. Bar 6's low of 15 would
        ' stay above it, so only the close-price setting can trigger this exit.
        oStop.CalculateExit(True, MakeSeries(), Nothing, 5, 15.5F, False, Nothing, Nothing, Nothing, tExit)
        Assert.Equal(5, tExit.nExitBar)                              ' 12 March is past the bar to test
        tExit.nExitBar = 6
        oStop.CalculateExit(True, MakeSeries(), Nothing, 5, 15.5F, False, Nothing, Nothing, Nothing, tExit)
        Assert.Equal(6, tExit.nExitBar)                              ' close 12 on 12 March is below 13
        Assert.Equal(enuStops.enuStopFixedLoss, tExit.nSigExit)
    End Sub

End Class
