Imports System.IO
Imports VTPatterns100
Imports Xunit

Public Class PatternsLibTests

    <Fact>
    Public Sub TestErrorHandling_LogsTheRaisedErrorAndResetErrorClearsIt()
        ' A unique folder name per run keeps log files from earlier runs out of the check.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "VTPatterns100Tests" & Guid.NewGuid.ToString("N"))
        Dim oLib As New CPatternsLib
        oLib.InitError(sDir, "Patterns.log")
        ' Clears any error flag left by earlier code, so ErrorOccurred reflects only the next
        ' call.
        oLib.ResetError()

        ' Raises a test error with the message "Testing error handling", then records it in the
        ' flag and in the log file.
        oLib.TestErrorHandling(False)

        Assert.True(oLib.ErrorOccurred())
        Assert.Contains("Testing error handling", File.ReadAllText(Path.Combine(sDir, "Patterns.log")))
        ' ResetError clears the flag but leaves the log file as it is.
        oLib.ResetError()
        Assert.False(oLib.ErrorOccurred())
    End Sub

End Class
