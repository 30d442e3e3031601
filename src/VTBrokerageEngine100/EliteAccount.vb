''' <summary>A broker account's Elite Trader settings: whether its trades are sent, and to which Elite account (name and ID).</summary>
Friend Class EliteAccount
    Friend bSendTrades As Boolean
    Friend sEliteAccount As String
    Friend nAccountID As Integer
End Class
