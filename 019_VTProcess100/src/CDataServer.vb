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
    Private ReadOnly mcolReferences As New Dictionary(Of CRTData, Integer)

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

    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
            ByVal nSymbolType As enuSymbolType, ByVal oClient As Object) As CRTData
        Dim sKey As String = sSymbol & "|" & sCountry & "|" & sExchange & "|" & CInt(nSymbolType)
        Dim oRec As CRTData = Nothing
        SyncLock mcolRecords
            If Not mcolRecords.TryGetValue(sKey, oRec) Then
                oRec = New CRTData(sSymbol, sCountry, sExchange, nSymbolType)
                mcolRecords.Add(sKey, oRec)
                mcolReferences.Add(oRec, 0)
            End If
            mcolReferences(oRec) += 1
        End SyncLock
        Return oRec
    End Function

    Public Sub FreeReference(ByVal oRec As CRTData, ByVal oClient As Object)
        If oRec Is Nothing Then Exit Sub
        SyncLock mcolRecords
            If Not mcolReferences.ContainsKey(oRec) Then Exit Sub
            mcolReferences(oRec) -= 1
            If mcolReferences(oRec) <= 0 Then
                mcolReferences.Remove(oRec)
                mcolRecords.Remove(oRec.Symbol & "|" & oRec.Country & "|" & oRec.Exchange & "|" & CInt(oRec.SymbolType))
            End If
        End SyncLock
    End Sub

End Class
