Imports DravoNo

''' <summary>Hands out the one CAnalyze of each symbol.</summary>
<ComClass(CAnalyzeServerClassID, CAnalyzeServerInterfaceID)> _
Public Class CAnalyzeServer

    Private ReadOnly mcolAnalyses As New Dictionary(Of String, CAnalyze)(StringComparer.OrdinalIgnoreCase)

    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
            ByVal nSymbolType As enuSymbolType, ByVal oClient As Object) As CAnalyze
        Dim sKey As String = CDataServer.SymbolKey(sSymbol, sCountry, sExchange, nSymbolType)
        Dim oAnalyze As CAnalyze = Nothing
        SyncLock mcolAnalyses
            If Not mcolAnalyses.TryGetValue(sKey, oAnalyze) Then
                oAnalyze = New CAnalyze
                mcolAnalyses.Add(sKey, oAnalyze)
            End If
        End SyncLock
        Return oAnalyze
    End Function

End Class
