Imports Xunit

Public Class SecurityExTests

    <Fact>
    Public Sub SecondHolderOfTheMasterMutexIsRefusedUntilTheFirstReleases()
        ' A unique name means no other test or process can already hold this mutex.
        Dim sName As String = "VCheckTests" & Guid.NewGuid.ToString("N")
        Using oFirst As New CSecurityEx, oSecond As New CSecurityEx
            Assert.True(oFirst.Acquire(sName))
            ' While the first object holds the mutex, a second is refused.
            Assert.False(oSecond.Acquire(sName))
            oFirst.Release()
            ' After the first releases it, the second can acquire it.
            Assert.True(oSecond.Acquire(sName))
        End Using
    End Sub

End Class
