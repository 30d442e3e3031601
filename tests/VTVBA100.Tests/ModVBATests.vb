Imports VTVBA100
Imports Xunit

Public Class ModVBATests

    <Fact>
    Public Sub TestErrorHandlingRaisesAndLogsWithoutPassingTheErrorOn()
        modVBA.ResetError()
        Assert.False(modVBA.ErrorOccurred())
        modVBA.TestErrorHandling(True)
        Assert.True(modVBA.ErrorOccurred())
        modVBA.ResetError()
    End Sub

End Class
