Imports DravoNo
Imports VTPatternEngine100
Imports Xunit

''' <summary>
''' Checks that analysis statistics are stored per pattern name and can be replaced, read back and
''' removed.
''' </summary>
Public Class PatternResultTests

    <Fact>
    Public Sub AnalysisStats_AreSavedUpdatedReadBackAndDeleted()
        ' The result starts with an empty pattern array, so no statistics exist until one is
        ' saved.
        Dim oResult As New CPatternResult(7, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1, New CPatternBase.TypePatternResult() {}, 4)
        Dim dBar, dAnalyzed As Date

        ' GetStatInfo returns False for a name that has never been saved.
        Assert.False(oResult.GetStatInfo("Saucer", dBar, dAnalyzed))

        ' Stores the bar date and the analysis time under the pattern's name.
        oResult.SaveAnalysisStats("Saucer", #3/2/2026#, #3/3/2026 9:30:00 AM#)
        Assert.True(oResult.GetStatInfo("Saucer", dBar, dAnalyzed))
        Assert.Equal(#3/2/2026#, dBar)
        Assert.Equal(#3/3/2026 9:30:00 AM#, dAnalyzed)

        ' Saving under a name that already exists replaces its entry, so Statistics still holds
        ' one item.
        oResult.SaveAnalysisStats("Saucer", #3/4/2026#, #3/5/2026#)
        Assert.True(oResult.GetStatInfo("Saucer", dBar, dAnalyzed))
        Assert.Equal(#3/4/2026#, dBar)
        Assert.Equal(1, oResult.Statistics.Count)

        ' After deletion the name is unknown again and the collection is empty.
        oResult.DeleteStat("Saucer")
        Assert.False(oResult.GetStatInfo("Saucer", dBar, dAnalyzed))
        Assert.Equal(0, oResult.Statistics.Count)
    End Sub

End Class
