Imports DravoNo
Imports VTUtility100

''' <summary>
''' Hands out one CRTData per symbol to every client that asks for it, counting the references:
''' each GetReference is paired with a FreeReference, and the record is dropped when the last
''' client frees it. No real-time feed is part of the program's parts here, so the server runs
''' end-of-day (EOD) and the records hold no live quote.
''' </summary>
<ComClass(CDataServerClassID, CDataServerInterfaceID)> _
Public Class CDataServer

    Private ReadOnly mcolRecords As New Dictionary(Of String, CRTData)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>True when the server has end-of-day data only (no real-time feed).</summary>
    Public ReadOnly Property EOD() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' True when the server holds data of the period: an end-of-day server holds the daily and
    ''' longer periods, not the intraday ones.
    ''' </summary>
    Public Function PCLoaded(ByVal oPeriod As CPeriod) As Boolean
        Return EOD AndAlso Not oPeriod.Intraday
    End Function

    ''' <summary>The key under which the servers keep what they hand out for one symbol.</summary>
    Friend Shared Function SymbolKey(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return sSymbol & "|" & sCountry & "|" & sExchange & "|" & CInt(nSymbolType)
    End Function

    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
            ByVal nSymbolType As enuSymbolType, ByVal oClient As Object) As CRTData
        Dim sKey As String = SymbolKey(sSymbol, sCountry, sExchange, nSymbolType)
        Dim oRec As CRTData = Nothing
        SyncLock mcolRecords
            If Not mcolRecords.TryGetValue(sKey, oRec) Then
                oRec = New CRTData(sSymbol, sCountry, sExchange, nSymbolType)
                mcolRecords.Add(sKey, oRec)
            End If
            oRec.mnReferences += 1
        End SyncLock
        Return oRec
    End Function

    Public Sub FreeReference(ByVal oRec As CRTData, ByVal oClient As Object)
        If oRec Is Nothing Then Exit Sub
        Dim sKey As String = SymbolKey(oRec.Symbol, oRec.Country, oRec.Exchange, oRec.SymbolType)
        SyncLock mcolRecords
            If oRec.mnReferences <= 0 OrElse Not mcolRecords.ContainsKey(sKey) Then Exit Sub
            oRec.mnReferences -= 1
            If oRec.mnReferences = 0 Then mcolRecords.Remove(sKey)
        End SyncLock
    End Sub

End Class
