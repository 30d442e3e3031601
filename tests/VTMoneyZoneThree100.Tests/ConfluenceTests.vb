Imports DravoNo
Imports VTMoneyZoneThree100
Imports Xunit

Public Class ConfluenceTests

    Private Class CBars
        Inherits CNSDPBase
    End Class

    ''' <summary>
    ''' One daily bar a period, increments of one point, so each period's value line is the middle
    ''' of its busiest increment: 10.5, 10.5, 14.5, 11.5, 14.5, 12.5. Lookback 3, two levels within
    ''' one true range, holding one period. Bar 2: 10.5 twice. Bar 3: 10.5 twice (14.5 alone). Bar 4
    ''' (true range 2.9): 10.5 and 11.5 are 1 apart, mean 11; 14.5 is 3 from 11.5. Bar 5 (true range
    ''' 0.4): 14.5 twice; 11 no longer holds.
    ''' </summary>
    <Fact>
    Public Sub ValueLineConfluenceGivesTheNearestGatheredLevelAboveAndBelowTheClose()
        Dim oDP As New CBars
        Dim afClose() As Single = {10.5F, 10.5F, 14.5F, 12.0F, 13.0F, 13.0F}
        oDP.SetBars({#1/2/2024#, #1/3/2024#, #1/4/2024#, #1/5/2024#, #1/8/2024#, #1/9/2024#}, afClose,
                    {10.8F, 10.9F, 14.8F, 12.4F, 14.9F, 13.2F}, {10.2F, 10.1F, 14.2F, 11.6F, 14.1F, 12.8F}, afClose, {100, 100, 100, 100, 100, 100})

        ' As VTLanguage100's VL_Conf_*: Size, Unit, Lookback EOD, Lookback RT, Boundary, ATR Periods,
        ' Confluence Lookback, Confluence Buffer, Min Confluence, Level Duration.
        Dim afParam() As Single = {1, enuMoneyZoneUnit.enuMoneyZoneUnitPointsPerIncrement, 1, 1, enuMoneyZoneBoundaries.enuDefault, 1, 3, 1, 2, 1}
        Dim oIndicator As New CValueLineConfluence
        For i As Integer = 0 To oIndicator.NumParameters - 1
            oIndicator.ParameterValue(i) = afParam(i)
        Next

        Dim afUpper() As Single = Nothing, afLower() As Single = Nothing, bSeperateArrays As Boolean
        Assert.True(oIndicator.GetEntryFilterData(oDP, Nothing, afUpper, afLower, bSeperateArrays))
        Assert.Equal(New Single() {0, 0, 0, 0, 0, 14.5F}, afUpper)
        Assert.Equal(New Single() {0, 0, 10.5F, 10.5F, 11.0F, 0}, afLower)
    End Sub

End Class
