Imports DravoNo
Imports MivoLor
Imports Xunit

Public Class BatchDownloadTests

    <Fact>
    Public Sub ABatchDownloadsTheActiveSymbolsAndASymbolCarriesOnFromItsLastBar()
        Dim oLibrary As New CTestLibrary
        ' Each row gives symbol, exchange, status and PE. CCC's status "D" marks it as not active.
        oLibrary.WriteSymbols({New Object() {"AAA", "NYSE", "A", 10}, New Object() {"BBB", "NYSE", "A", 30}, New Object() {"CCC", "NYSE", "D", 12}})
        For Each sSymbol As String In {"AAA", "BBB", "CCC"}
            ' Closes(25, 50, 1) adds 1 on even indices, so the last close, at index 24, is 51.
            oLibrary.WriteBars(sSymbol, CTestLibrary.Closes(25, 50, 1))
        Next
        Dim atBars() As TypeBar = Nothing
        Dim nBars As Integer
        Dim tAAA As New TypeSymbol("AAA", "US", "NYSE", enuSymbolType.enuSecurity)

        ' Only active symbols are fetched, which is why CCC has no history at 145.
        Assert.True(oLibrary.Batch.DownloadBatch(0, True, {enuSymbolType.enuSecurity}, 1, True, False, Nothing, Nothing))
        Assert.True(goDBUpdates.LoadHistory(tAAA, Date.MaxValue, Integer.MaxValue, atBars, nBars))
        Assert.Equal(25, nBars)
        Assert.Equal(51.0F, atBars(nBars - 1).tQuote.fPrice)
        Assert.True(goDBUpdates.HistoryExists(New TypeSymbol("BBB", "US", "NYSE", enuSymbolType.enuSecurity)))
        Assert.False(goDBUpdates.HistoryExists(New TypeSymbol("CCC", "US", "NYSE", enuSymbolType.enuSecurity)))
        Assert.Equal(Today, oLibrary.Batch.QuotesLastUpdated("US", enuSymbolType.enuSecurity).Date)

        ' Dropping the last 3 of 25 bars leaves 22. DownloadSymbol then restores 25, and the
        ' distinct-date check shows no bar was stored twice.
        Assert.True(oLibrary.Batch.DeleteSymbolDataByBars("AAA", "US", "NYSE", enuSymbolType.enuSecurity, 3))
        goDBUpdates.LoadHistory(tAAA, Date.MaxValue, Integer.MaxValue, atBars, nBars)
        Assert.Equal(22, nBars)
        Assert.True(oLibrary.Batch.DownloadSymbol("AAA", "US", "NYSE", enuSymbolType.enuSecurity))
        goDBUpdates.LoadHistory(tAAA, Date.MaxValue, Integer.MaxValue, atBars, nBars)
        Assert.Equal(25, nBars)
        Assert.Equal(25, atBars.Select(Function(t) t.dDate).Distinct.Count)
    End Sub

End Class
