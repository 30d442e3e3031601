' Caches Elite trade settings for each broker and account pair. Each setting is loaded from an
' INI-style table in the brokerage database on first read and written back on assignment. A
' two-level map holds the loaded EliteAccount values so that later reads skip the database. The
' outer key is the prefixed broker name and the inner key is the account name, both
' case-insensitive under the current culture.
Imports COTUtility
Imports EvveRen.CDBUtils
Imports VTUtility100

Friend Class CEliteAccountManager
    Private mcolSend As SortedList(Of String, SortedList(Of String, EliteAccount))

    Sub New()
        mcolSend = New SortedList(Of String, SortedList(Of String, EliteAccount))(StringComparer.CurrentCultureIgnoreCase)
    End Sub

    Default Friend Property SendTrades(ByVal sBroker As String, ByVal sAccountName As String) As EliteAccount
        Get
            ' The prefix is added before the cache lookup, so the cache keys use the prefixed name
            ' and the INI section becomes "TradeProcessor_EliteTrader_" plus the broker.
            sBroker = "EliteTrader_" + sBroker
            If Not mcolSend.ContainsKey(sBroker) Then
                mcolSend.Add(sBroker, New SortedList(Of String, EliteAccount)(StringComparer.CurrentCultureIgnoreCase))
            End If
            Dim colAccountMap As SortedList(Of String, EliteAccount) = mcolSend(sBroker)
            If Not colAccountMap.ContainsKey(sAccountName) Then
                Dim i As CIni = New CIni(BrokerageDBPath(), INITableName())
                Try
                    Dim ea As New EliteAccount()
                    ' When a key is absent, these defaults apply: sending off, an empty account
                    ' and an ID of -1.
                    ea.bSendTrades = i.LoadData("TradeProcessor_" & sBroker, sAccountName, False)
                    ea.sEliteAccount = i.LoadData("TradeProcessor_" & sBroker, sAccountName & "_EliteAccount", "")
                    ea.nAccountID = i.LoadData("TradeProcessor_" & sBroker, sAccountName & "_EliteAccountID", -1)
                    ' The entry is cached only if all three loads succeed, and the Finally block
                    ' disposes the CIni either way.
                    colAccountMap.Add(sAccountName, ea)
                Finally
                    i.Dispose()
                End Try
            End If
            Return colAccountMap(sAccountName)
        End Get
        Set(ByVal value As EliteAccount)
            sBroker = "EliteTrader_" + sBroker
            Dim i As CIni = New CIni(BrokerageDBPath(), INITableName())
            Try
                i.SaveData("TradeProcessor_" & sBroker, sAccountName, value.bSendTrades)
                i.SaveData("TradeProcessor_" & sBroker, sAccountName & "_EliteAccount", value.sEliteAccount)
                i.SaveData("TradeProcessor_" & sBroker, sAccountName & "_EliteAccountID", value.nAccountID)
            Finally
                i.Dispose()
            End Try
            ' The cache is updated only after all three saves finish, so a failed save leaves the
            ' earlier cached value in place.
            If Not mcolSend.ContainsKey(sBroker) Then
                mcolSend.Add(sBroker, New SortedList(Of String, EliteAccount)(StringComparer.CurrentCultureIgnoreCase))
            End If
            Dim colAccountMap As SortedList(Of String, EliteAccount) = mcolSend(sBroker)
            colAccountMap(sAccountName) = value
        End Set
    End Property


End Class
