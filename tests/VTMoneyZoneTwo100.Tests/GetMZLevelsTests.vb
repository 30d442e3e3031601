Imports DravoNo
Imports VTMoneyZoneTwo100
Imports Xunit

Public Class GetMZLevelsTests

    Private Class CBars
        Inherits CNSDPBase
    End Class

    ''' <summary>
    ''' Three daily periods of two bars, increments of one point. Period 0: 10:100, 11:300, 12:200,
    ''' 13:200, money zone 11-14. Period 1: 10:40, 11:40, 12:50, money zone 10-13. Periods 0 and 1
    ''' together: 10:140, 11:340, 12:250, 13:200 (70% of 930 is 651: 11, 12, 13 hold 790), 11-14.
    ''' GetMZLevels sets the hidden last parameter (the periods profiled) to 100, so period 2 gets
    ''' the zone of periods 0 and 1, not period 1's alone.
    ''' </summary>
    <Fact>
    Public Sub GetMZLevelsProfilesAllEarlierPeriodsThroughTheHiddenLastParameter()
        Dim oDP As New CBars
        Dim afClose() As Single = {11.0F, 13.0F, 12.4F, 10.7F, 12.0F, 12.0F}
        oDP.SetBars({#1/2/2024#, #1/3/2024#, #1/4/2024#, #1/5/2024#, #1/8/2024#, #1/9/2024#}, afClose,
                    {11.5F, 13.5F, 12.8F, 11.9F, 12.5F, 12.5F}, {10.2F, 11.2F, 12.1F, 10.4F, 11.5F, 11.5F}, afClose, {200, 600, 50, 80, 10, 10})

        ' Size, Unit, Lookback EOD, Lookback RT at 0-3; the boundary (default) comes from index 6.
        Dim afParams() As Single = {1, enuMoneyZoneUnit.enuMoneyZoneUnitPointsPerIncrement, 2, 2, 0, 0, enuMoneyZoneBoundaries.enuDefault}
        Dim afHigh() As Single = Nothing, afLow() As Single = Nothing

        Assert.True(modGeneral.GetMZLevels(oDP, Nothing, False, Nothing, 0, afParams, afHigh, afLow))
        Assert.Equal(New Single() {0, 0, 14, 14, 14, 14}, afHigh)
        Assert.Equal(New Single() {0, 0, 11, 11, 11, 11}, afLow)
    End Sub

End Class
