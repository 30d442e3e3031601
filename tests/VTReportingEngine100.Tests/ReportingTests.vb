Imports System.IO
Imports Xunit

Public Class ReportingTests

    <Fact>
    Public Sub LogItWritesTheSameLineOnlyOnceInSixtySeconds()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "ReportingTests" & Guid.NewGuid.ToString("N"))
        ' Sends log output to a fresh folder, so the file holds only these calls.
        DravoNo.modOTError.InitError(sDir, "Test.log")
        CLogUtils.LogIt("Position closed via Trade Throttle.", CLogUtils.enuLogFrequency.FREQ_60SECS)
        CLogUtils.LogIt("Position closed via Trade Throttle.", CLogUtils.enuLogFrequency.FREQ_60SECS)
        CLogUtils.LogIt("Trade Throttle failed to close Position.", CLogUtils.enuLogFrequency.FREQ_60SECS)
        Dim asLines As String() = File.ReadAllLines(Path.Combine(sDir, "Test.log"))
        Directory.Delete(sDir, True)
        ' One line each for the two distinct messages.
        Assert.Equal(2, asLines.Length)
    End Sub

End Class
