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
    End Sub

End Class
