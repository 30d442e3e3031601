Imports System.IO
Imports Xunit

Public Class GraphsTests

    <Fact>
    Public Sub DrawingObjectKeepsThePropertiesSetOnIt()
        Dim oGraph As CDrawBase = New CDrawRectangle
        oGraph.GraphScale = 1
        oGraph.SetProperties(3, #1/2/2026#)
        oGraph.SetProperties(4, 101.5F)
        oGraph.SetProperties(4, 102.5F)
        Assert.Equal(1, oGraph.GraphScale)
        Assert.Equal(#1/2/2026#, oGraph.GetProperties(3))
        Assert.Equal(102.5F, oGraph.GetProperties(4))
        Assert.Null(oGraph.GetProperties(5))
    End Sub

    <Fact>
    Public Sub TestErrorHandlingLogsTheRaisedErrorUntilReset()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "GraphsTests" & Guid.NewGuid.ToString("N"))
        Dim oLib As New COTGraphsLib
        oLib.InitError(sDir, "Graphs.log")
        oLib.ResetError()
        oLib.TestErrorHandling(False)
        Assert.True(oLib.ErrorOccurred())
        Assert.Contains("ERROR -2: Testing error handling", File.ReadAllText(Path.Combine(sDir, "Graphs.log")))
        oLib.ResetError()
        Assert.False(oLib.ErrorOccurred())
        Directory.Delete(sDir, True)
    End Sub

End Class
