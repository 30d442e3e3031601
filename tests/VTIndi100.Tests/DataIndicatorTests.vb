Imports DravoNo
Imports Xunit

Public Class DataIndicatorTests

    Private Class TestDP
        Inherits COTDPBase
    End Class

    ''' <summary>
    ''' The given closes fill every price and volume field.
    ''' </summary>
    Private Shared Function MakeDP(ByVal adDate() As Date, ByVal afClose() As Single) As TestDP
        Dim oDP As New TestDP
        oDP.SetBars(adDate, afClose, afClose, afClose, afClose, afClose)
        Return oDP
    End Function

    <Fact>
    Public Sub COTIndex_PlacesTheNetLongsInTheirRangeOverThePeriods_AndNeedsTheSeriesCOTData()
        Dim adDate(4) As Date
        For i As Integer = 0 To 4
            ' The bars are one week apart.
            adDate(i) = #1/5/2026#.AddDays(7 * i)
        Next
        Dim oDP As TestDP = MakeDP(adDate, New Single() {1, 1, 1, 1, 1})
        Dim oInd As New CCOTIndex
        oInd.ParameterValue(0) = 3
        Dim afLong() As Single = Nothing, afShort() As Single = Nothing, bSeparate As Boolean

        ' Without the COT net-long calculation on the data, the indicator answers False.
        Assert.False(oInd.GetEntryFilterData(oDP, New CIndicatorLib, afLong, afShort, bSeparate))

        ' The calculation is stored under the enum's numeric value as text, and the next call
        ' finds it under that key.
        oDP.SetCalculation(CStr(CInt(enuDPCalculationType.enuDPCalculationTypeCOTNetLongData)), New Single() {0, 10, 5, 20, 15})
        Assert.True(oInd.GetEntryFilterData(oDP, New CIndicatorLib, afLong, afShort, bSeparate))
        ' 5 in 0..10 -> 50; 20 in 5..20 -> 100; 15 in 5..20 -> 66.67
        Assert.Equal(50.0F, afLong(2), 3)
        Assert.Equal(100.0F, afLong(3), 3)
        Assert.Equal(66.667F, afLong(4), 2)
    End Sub

    <Fact>
    Public Sub Seasonality_IsTheEarlierYearsAverageYearToDateChangeAtTheSameDayOfTheYear()
        ' Each year's change runs from its first bar: 2024 goes from 100 to 110, +10 %, and 2025
        ' from 200 to 190, -5 %; 2026's own change, 50 to 60, plays no part in its value.
        Dim adDate() As Date = {#1/2/2024#, #1/10/2024#, #1/2/2025#, #1/10/2025#, #1/3/2026#, #1/12/2026#}
        Dim oDP As TestDP = MakeDP(adDate, New Single() {100, 110, 200, 190, 50, 60})
        Dim afLong() As Single = Nothing, afShort() As Single = Nothing, bSeparate As Boolean
        Assert.True(New CSeasonalityIndicator().GetEntryFilterData(oDP, New CIndicatorLib, afLong, afShort, bSeparate))
        ' 2024 has no earlier year; 10 Jan 2025 gets 2024's +10 %; 12 Jan 2026 the mean of +10 % and -5 %
        Assert.Equal(0.0F, afLong(1))
        Assert.Equal(10.0F, afLong(3), 3)
        Assert.Equal(2.5F, afLong(5), 3)
    End Sub

End Class
