Imports DravoNo
Imports VTMoneyZone100
Imports VTMoneyZone100.modMoneyZone
Imports Xunit

''' <summary>
''' Four daily bars, two to a period, increments of one point. Period 0's profile: bar 0
''' (10.2-11.5, 200) gives 100 to 10 and 11; bar 1 (11.2-13.5, 600) gives 200 to 11, 12 and 13:
''' 10:100, 11:300, 12:200, 13:200 of 800. Value line: the middle of 11, 11.5. Money zone (70%,
''' 560): 11 (300), then 12 (200 above against 100 below), then 13: 700, so 11 to 14. Period 1's
''' bars get these levels; period 0's bars have none.
''' </summary>
Public Class MoneyZoneTests

    Friend Shared ReadOnly afHigh() As Single = {11.5F, 13.5F, 12.8F, 11.9F}
    Friend Shared ReadOnly afLow() As Single = {10.2F, 11.2F, 12.1F, 10.4F}
    Friend Shared ReadOnly afClose() As Single = {11.0F, 13.0F, 12.4F, 10.7F}
    Friend Shared ReadOnly afVolume() As Single = {200, 600, 50, 80}
    Friend Shared ReadOnly adDate() As Date = {#1/2/2024#, #1/3/2024#, #1/4/2024#, #1/5/2024#}

    Private Shared Function Levels(ByVal nOutput As enuMZOutput, ByVal bDeveloping As Boolean, ByRef afLower() As Single) As Single()
        Dim afUpper() As Single = Nothing
        Assert.True(CalculateLevels(nOutput, bDeveloping, 4, afHigh, afLow, afClose, afVolume, adDate, 0.01F,
                                    1, enuMoneyZoneUnit.enuMoneyZoneUnitPointsPerIncrement, 2, 2, enuMoneyZoneBoundaries.enuDefault, 1, VALUE_AREA_PERCENT, 0,
                                    afUpper, afLower))
        Return afUpper
    End Function

    <Fact>
    Public Sub MoneyZoneIsTheBandHoldingSeventyPercentOfThePreviousPeriodsVolume()
        Dim afLower() As Single = Nothing
        Dim afUpper() As Single = Levels(enuMZOutput.enuMZMoneyZone, False, afLower)
        Assert.Equal(New Single() {0, 0, 14, 14}, afUpper)
        Assert.Equal(New Single() {0, 0, 11, 11}, afLower)
    End Sub

    <Fact>
    Public Sub ValueLineIsTheMiddleOfTheBusiestIncrement()
        Dim afLower() As Single = Nothing
        Assert.Equal(New Single() {0, 0, 11.5F, 11.5F}, Levels(enuMZOutput.enuMZValueLine, False, afLower))
        ' Developing: bar 0 alone has 100 at 10 and 11 (the lower wins); bars 0-1 as above.
        Assert.Equal(New Single() {10.5F, 11.5F}, Levels(enuMZOutput.enuMZValueLine, True, afLower).Take(2).ToArray())
    End Sub

    <Fact>
    Public Sub VolumeAtPriceIsThePreviousPeriodsVolumeAtTheClose()
        Dim afLower() As Single = Nothing
        ' Bar 2 closes at 12.4 (increment 12: 200), bar 3 at 10.7 (increment 10: 100).
        Assert.Equal(New Single() {0, 0, 200, 100}, Levels(enuMZOutput.enuMZVolumeAtPrice, False, afLower))
    End Sub

End Class
