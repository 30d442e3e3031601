Imports DravoNo
Imports Xunit

Public Class ProcessTests

    <Fact>
    Public Sub DataServerHandsOutOneRecordPerSymbolUntilEveryReferenceIsFreed()
        Dim oServer As New CDataServer
        Dim oFirst As CRTData = oServer.GetReference("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, Nothing)
        Dim oSecond As CRTData = oServer.GetReference("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, Nothing)
        Assert.Same(oFirst, oSecond)
        oServer.FreeReference(oFirst, Nothing)
        Assert.Same(oFirst, oServer.GetReference("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, Nothing))
        oServer.FreeReference(oFirst, Nothing)
        oServer.FreeReference(oFirst, Nothing)
        Assert.NotSame(oFirst, oServer.GetReference("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, Nothing))

        ' an end-of-day server holds the daily data, not the intraday
        Assert.True(oServer.PCLoaded(New VTUtility100.CPeriod(enuPeriodicity.enuPeriodDaily, 1)))
        Assert.False(oServer.PCLoaded(New VTUtility100.CPeriod(enuPeriodicity.enuPeriodMinutes, 5)))
    End Sub

End Class
