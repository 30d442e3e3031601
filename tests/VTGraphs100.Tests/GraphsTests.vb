Imports System.IO
Imports DravoNo
Imports Xunit

Public Class GraphsTests

    <Fact>
    Public Sub TestErrorHandlingLogsTheRaisedErrorUntilReset()
        ' A directory unique to this run keeps the log apart from other runs, and it is removed at
        ' the end.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "GraphsTests" & Guid.NewGuid.ToString("N"))
        Dim oLib As New COTGraphsLib
        oLib.InitError(sDir, "Graphs.log")
        oLib.ResetError()
        oLib.TestErrorHandling(False)
        ' The raised error, code -2, stays reported and in the log until ResetError clears it.
        Assert.True(oLib.ErrorOccurred())
        Assert.Contains("ERROR -2: Testing error handling", File.ReadAllText(Path.Combine(sDir, "Graphs.log")))
        oLib.ResetError()
        Assert.False(oLib.ErrorOccurred())
        Directory.Delete(sDir, True)
    End Sub

End Class
