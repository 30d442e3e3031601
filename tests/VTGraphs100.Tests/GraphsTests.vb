Imports System.IO
Imports DravoNo
Imports Xunit

Public Class GraphsTests

    <Fact>
    Public Sub DrawingObjectKeepsThePropertiesSetOnIt_AndGivesThemBackThroughItsSettings()
        Dim oGraph As IOTGraph = New CDrawRectangle
        Assert.True(oGraph.IsEmpty)
        oGraph.GraphScale = 1
        oGraph.SetProperties(enuOPProperties.Date1, #1/2/2026#)
        oGraph.SetProperties(enuOPProperties.Value1, 101.5F)
        oGraph.SetProperties(enuOPProperties.Value1, 102.5F)
        Assert.False(oGraph.IsEmpty)
        Assert.Equal(1, oGraph.GraphScale)
        Assert.Equal(102.5F, oGraph.GetProperties(enuOPProperties.Value1))
        Assert.Null(oGraph.GetProperties(enuOPProperties.Value2))

        Dim oCopy As IOTGraph = New CDrawRectangle
        oCopy.SetSettings(oGraph.GetSettings())
        Assert.Equal(#1/2/2026#, oCopy.GetProperties(enuOPProperties.Date1))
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
