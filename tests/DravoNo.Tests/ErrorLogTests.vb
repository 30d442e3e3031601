Imports System.IO
Imports Xunit

Public Class ErrorLogTests

    <Fact>
    Public Sub TL_FillsArgumentsFromTheHighestIndexAndExpandsMarkers()
        ' Placeholders are filled from the highest index down, so %10 and %11 become "ten" and
        ' "eleven" instead of %1 followed by a digit. A Nothing argument prints as "(nothing)",
        ' and \n and \t turn into a new line and a tab.
        Dim s As String = TL("%1|%2|%10|%11\n\t%3", "a", "b", Nothing, 4, 5, 6, 7, 8, 9, "ten", "eleven")
        Assert.Equal("a|b|ten|eleven" & vbNewLine & vbTab & "(nothing)", s)
    End Sub

    <Fact>
    Public Sub LoggedErrorLandsInTheLogFile_AndCatchWithTheFilterRunsUnderMono()
        ' A new folder for each run means the assertion reads only this test's log.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "DravoNoTests" & Guid.NewGuid.ToString("N"))
        modOTError.InitError(sDir, "Test.log")
        modOTError.ResetError()
        Dim stack As String = ""
        Dim bCaught As Boolean = False
        Try
            Err.Raise(1234, "test", "Raised on purpose")
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, stack)
            bCaught = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & stack, False)
        End Try
        Assert.True(bCaught)
        ' LogError sets the error flag, and ResetError clears it again.
        Assert.True(modOTError.ErrorOccurred())
        Dim sLog As String = File.ReadAllText(Path.Combine(sDir, "Test.log"))
        Assert.Contains("ERROR 1234: Raised on purpose", sLog)
        modOTError.ResetError()
        Assert.False(modOTError.ErrorOccurred())
    End Sub

    <Fact>
    Public Sub AnExceptionAddedAsFilteredIsNotLogged()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "DravoNoTests" & Guid.NewGuid.ToString("N"))
        modOTError.InitError(sDir, "Test.log")
        ' The error flag is module state that lasts across tests, so it is cleared before the test
        ' relies on it being false.
        modOTError.ResetError()
        ' Only the exact pair of type name and number is filtered: number 77 is skipped, while 78
        ' of the same type is logged.
        modOTError.AddFilterException("TimeoutException", 77)
        modOTError.LogError(New TimeoutException, 77, "expected", "")
        Assert.False(modOTError.ErrorOccurred())
        modOTError.LogError(New TimeoutException, 78, "not expected", "")
        Assert.True(modOTError.ErrorOccurred())
    End Sub

End Class
