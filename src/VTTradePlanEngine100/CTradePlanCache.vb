Imports DravoNo

''' <summary>
''' The trade plans that the manager runs, one per account and symbol (symbol, country, exchange,
''' symbol type). The account of a plan is its own AccountName. Ticks, order and position events
''' and the save timer reach it from several threads, so each member locks it.
''' </summary>
Public Class CTradePlanCache

    Private ReadOnly mcolPlans As New Dictionary(Of String, ITradePlan)(StringComparer.OrdinalIgnoreCase)

    Private Shared Function Key(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return sAccount & ";" & sSymbol & ";" & sCountry & ";" & sExchange & ";" & CInt(nSymbolType).ToString()
    End Function

    ''' <summary>Caches the plan under its account and the symbol, in place of any plan there.</summary>
    Public Sub Add(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oTradePlan As ITradePlan)
        SyncLock mcolPlans
            mcolPlans(Key(oTradePlan.AccountName, sSymbol, sCountry, sExchange, nSymbolType)) = oTradePlan
        End SyncLock
    End Sub

    Public Function Contains(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
        SyncLock mcolPlans
            Return mcolPlans.ContainsKey(Key(sAccount, sSymbol, sCountry, sExchange, nSymbolType))
        End SyncLock
    End Function

    ''' <summary>The account's plan for the symbol, or Nothing.</summary>
    Public Function GetPlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan
        Dim oPlan As ITradePlan = Nothing
        SyncLock mcolPlans
            mcolPlans.TryGetValue(Key(sAccount, sSymbol, sCountry, sExchange, nSymbolType), oPlan)
        End SyncLock
        Return oPlan
    End Function

    Public Sub Remove(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        SyncLock mcolPlans
            mcolPlans.Remove(Key(sAccount, sSymbol, sCountry, sExchange, nSymbolType))
        End SyncLock
    End Sub

    ''' <summary>A copy of the cached plans, which the caller may walk while the cache changes.</summary>
    Public Function CachedPlans() As List(Of ITradePlan)
        SyncLock mcolPlans
            Return New List(Of ITradePlan)(mcolPlans.Values)
        End SyncLock
    End Function

End Class
