Imports System.IO
Imports VTBrokerageEngine100

''' <summary>The Elite Trader settings of the broker accounts, in the brokerage database.</summary>
Public Class EliteAccountTests

    <Fact>
    Public Sub SendTradesIsSavedPerBrokerAccountAndReadBack()
        File.Delete(EvveRen.CDBUtils.BrokerageDBPath().Replace("\"c, Path.DirectorySeparatorChar))
        Dim oSaved As New CEliteAccountManager
        oSaved("Paper", "ACC1") = New EliteAccount With {.bSendTrades = True, .sEliteAccount = "Trend-Daily", .nAccountID = 1}

        Dim oRead As New CEliteAccountManager
        Dim oAccount As EliteAccount = oRead("paper", "acc1")
        Assert.True(oAccount.bSendTrades)
        Assert.Equal("Trend-Daily", oAccount.sEliteAccount)
        Assert.Equal(1, oAccount.nAccountID)
        ' Another broker's account of the same name, and an account never set, send nothing.
        Assert.False(oRead("TradeKing", "ACC1").bSendTrades)
        Assert.Equal(-1, oRead("Paper", "ACC2").nAccountID)
    End Sub

End Class
