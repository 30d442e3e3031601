Imports System.IO
Imports DravoNo
Imports VTMeasure100
Imports VTUtility100
Imports Xunit

''' <summary>
''' Checks the relative-momentum measure by feeding it a chart series and a market series of known
''' closes and tracing each expected value by hand.
''' </summary>
Public Class RelativeMomentumTests

    ''' <summary>A chart series whose data source answers GetDPExEx with the market series.</summary>
    Private Class CSeries
        Inherits COTDPBase

        ''' <summary>
        ''' The series that GetDPExEx hands back. It must be assigned before Transform runs, because
        ''' the measure reads the market's closes from it.
        ''' </summary>
        Public Market As COTDPBase
        ''' <summary>
        ''' Holds the symbol from the measure's latest market request, so the test can see which
        ''' market the measure asked for.
        ''' </summary>
        Public MarketSymbol As String

        ''' <summary>
        ''' Builds one bar per close, each dated one calendar day after the one before. Every price
        ''' array and the volume array are the closes themselves, so any field the measure reads
        ''' gives the same value.
        ''' </summary>
        Public Sub New(ByVal afClose() As Single)
            Dim adDate(afClose.Length - 1) As Date
            For i As Integer = 0 To afClose.Length - 1
                ' The days step by one calendar day and do not skip weekends.
                adDate(i) = #1/5/2026#.AddDays(i)
            Next
            Symbol = "IBM"
            Period = New CPeriod(enuPeriodicity.enuPeriodDaily, 1)
            SetBars(adDate, afClose, afClose, afClose, afClose, afClose)
        End Sub

        ''' <summary>
        ''' Every argument but the symbol is ignored. The symbol is recorded, and the same Market
        ''' series comes back whatever exchange, periodicity or compression was asked for.
        ''' </summary>
        Public Overrides Function GetDPExEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bKeepReference As Boolean) As COTDPBase
            MarketSymbol = sSymbol
            Return Market
        End Function
    End Class

    <Fact>
    Public Sub RMST_IsTheStocksReturnLessTheMarketSymbolsOverThePeriods_AboveAndBelowItsThresholds()
        ' goGlobals is shared module state. It is saved here and restored in Finally so that later
        ' tests see the original object even when an assertion fails.
        Dim oSaved As CGlobals = modUtilityMain.goGlobals
        Try
            ' Fresh globals give the measure a settings file at a unique temporary path, so runs
            ' never share stored settings.
            modUtilityMain.goGlobals = New CGlobals
            modUtilityMain.goGlobals.goIni = New CIni(Path.Combine(Path.GetTempPath(), "vtmeasure_" & Guid.NewGuid().ToString("N") & ".otd"))
            ' The chart closes at 100, 100, 110, 120 and the market at 100, 100, 105, 130.
            Dim oChart As New CSeries(New Single() {100, 100, 110, 120})
            oChart.Market = New CSeries(New Single() {100, 100, 105, 130})
            Dim oMeasure As New CMeasureRMST
            ' Two bars of look-back: bar 2 is measured against bar 0 and bar 3 against bar 1, both
            ' of which close at 100 in each series.
            oMeasure.Parameter(0) = 2
            Dim fValue, fGhost As Single

            ' bar 2: 100*(110/100 - 105/100) = 5
            Assert.True(oMeasure.Transform(oChart, Nothing, 2, False, Nothing, fValue, fGhost))
            ' The last argument compares to three decimal places, which absorbs Single rounding in
            ' 1.1 and 1.05.
            Assert.Equal(5.0F, fValue, 3)
            ' A value of 5 lies above the measure's positive threshold.
            Assert.True(fValue > oMeasure.PositiveThreshold)
            ' The chart's symbol is IBM, yet the measure asks its data source for SPY as the
            ' market.
            Assert.Equal("SPY", oChart.MarketSymbol)

            ' bar 3: 100*(120/100 - 130/100) = -10; the ghost is the bar before: 5
            Assert.True(oMeasure.Transform(oChart, Nothing, 3, True, Nothing, fValue, fGhost))
            ' 120/100 is 1.2 and 130/100 is 1.3, so the value is 100 × (−0.1) = −10.
            Assert.Equal(-10.0F, fValue, 3)
            Assert.True(fValue < oMeasure.NegativeThreshold)
            ' Passing True as the fourth argument makes Transform also fill fGhost with the
            ' previous bar's value.
            Assert.Equal(5.0F, fGhost, 3)

            ' Bar 1 minus the two-bar look-back gives index −1, so there is no earlier bar and
            ' Transform returns False.
            Assert.False(oMeasure.Transform(oChart, Nothing, 1, False, Nothing, fValue, fGhost))
        Finally
            ' Restores the saved globals whether or not the assertions passed.
            modUtilityMain.goGlobals = oSaved
        End Try
    End Sub

    ''' <summary>
    ''' The full scale tells the periodicities apart that its Select Case names: minutes, hourly,
    ''' intraday and quarter-hour bars each have their own case.
    ''' </summary>
    <Fact>
    Public Sub RMST_FullScaleOfEachPeriodicityItsCasesName()
        ' GetFullScale is a non-public instance method, so it is reached through reflection.
        Dim oGetFullScale = GetType(CMeasureRMST).GetMethod("GetFullScale", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim oMeasure As New CMeasureRMST
        ' Wraps the reflected call: it builds a CPeriod from a periodicity and compression,
        ' invokes GetFullScale on the one measure, and converts the boxed result to Single.
        Dim fnScale = Function(nPeriodicity As enuPeriodicity, nCompression As Short) CSng(oGetFullScale.Invoke(oMeasure, New Object() {New CPeriod(nPeriodicity, nCompression)}))
        ' Minute and Intraday bars at the same compression of 5 give 10 and 0.5, so each goes
        ' through a different case.
        Assert.Equal(10.0F, fnScale(enuPeriodicity.Minute, 5))
        Assert.Equal(0.5F, fnScale(enuPeriodicity.Intraday, 5))
        ' Quarter-hour bars give 0.5 at compression 1 but 2 at compression 5, so that case scales
        ' with the compression.
        Assert.Equal(0.5F, fnScale(enuPeriodicity.Quarter_Hour, 1))
        Assert.Equal(2.0F, fnScale(enuPeriodicity.Quarter_Hour, 5))
    End Sub

End Class
