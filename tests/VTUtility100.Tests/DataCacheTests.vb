Imports DravoNo
Imports VTUtility100

Public Class DataCacheTests

    ''' <summary>A chart series whose data source answers GetDPExEx with one given series.</summary>
    Private Class CSeries
        Inherits COTDPBase

        ''' <summary>
        ''' Other is the series GetDPExEx hands back for any request. Loads counts those requests,
        ''' so a test can tell a cached answer from a new load.
        ''' </summary>
        Public Other As COTDPBase
        Public Loads As Integer

        Public Sub New(ByVal sSymbol As String, ByVal adDates() As Date, ByVal afClose() As Single)
            Symbol = sSymbol
            Period = New CPeriod(enuPeriodicity.enuPeriodDaily, 1)
            SetBars(adDates, afClose, afClose, afClose, afClose, afClose)
        End Sub

        Public Overrides Function GetDPExEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bKeepReference As Boolean) As COTDPBase
            Loads += 1
            Return Other
        End Function
    End Class

    ''' <summary>
    ''' The index lacks a bar on the chart's third date, so that slot takes the prior close of 20,
    ''' giving 10, 20, 20, 40, 50. A second GetData call must return the very same array without
    ''' loading the index again.
    ''' </summary>
    <Fact>
    Public Sub OtherSymbolIsAlignedToTheChartCarryingTheLastCloseOverMissingBarsAndCached()
        Dim oChart As New CSeries("IBM", {#1/4/2010#, #1/5/2010#, #1/6/2010#, #1/7/2010#, #1/8/2010#}, {1, 2, 3, 4, 5})
        ' The index has no bar on 6 January.
        oChart.Other = New CSeries("SPX", {#1/4/2010#, #1/5/2010#, #1/7/2010#, #1/8/2010#}, {10, 20, 40, 50})

        Dim oCache As New CCustomDataCache
        Dim afClose() As Single = oCache.GetData(oChart, "SPX", "US", "", enuSymbolType.enuSymbolTypeIndex, CCustomDataCache.enuField.Close)
        Assert.Equal(New Single() {10, 20, 20, 40, 50}, afClose)

        ' Assert.Same checks that it is the identical array, not merely an equal one.
        Assert.Same(afClose, oCache.GetData(oChart, "SPX", "US", "", enuSymbolType.enuSymbolTypeIndex, CCustomDataCache.enuField.Close))
        Assert.Equal(1, oChart.Loads)
    End Sub

End Class
