' Callback contract for a real-time data manager. Its events cover connection and logon results,
' status and user messages, errors and symbol errors, seconds since the last update, bar updates,
' field updates and server corrections. Data callbacks identify their subscription by
' lSymbolHandle.
Imports System.Runtime.InteropServices

<Guid("9890F0F1-0A20-41D9-B686-84633962CD56")> _
Public Interface IRTManagerEvents
    Sub OnLogon(ByVal nErrCode As enuErrorCode)
    Sub OnDisconnect(ByVal nErrCode As enuErrorCode)
    Sub OnConnect()
    Sub OnSymbolError(ByVal lSymbolHandle As Integer, ByVal nErrCode As enuErrorCode)
    Sub OnStatusMessage(ByVal sMessage As String)
    Sub OnUserMessage(ByVal sMessage As String)
    Sub OnError(ByVal nErrCode As enuErrorCode, ByVal sErrDesc As String, ByVal sSource As String)
    Sub OnTimeSinceLastUpdate(ByVal nNumSeconds As Integer)
    ''' <summary>
    ''' Bar data arrives as separate arrays for date, open, high, low, close, volume and open
    ''' interest, alongside nNumRecs. bEndOfData and bCorrection are flags on the whole batch.
    ''' </summary>
    Sub OnDataChange(ByVal lSymbolHandle As Integer, ByVal nPeriodicity As enuPeriodicity, _
                    ByVal nCompression As Short, ByVal nNumRecs As Integer, ByVal adDateTime() As Date, _
                    ByVal afOpen() As Single, ByVal afHigh() As Single, _
                    ByVal afLow() As Single, ByVal afClose() As Single, _
                    ByVal afVolume() As Single, ByVal afOpenInt() As Single, _
                    ByVal bEndOfData As Boolean, ByVal bCorrection As Boolean)
    ''' <summary>
    ''' anFields and avValues arrive together with nNumFields. The values are typed as Object, so
    ''' each field can carry its own type.
    ''' </summary>
    Sub OnFieldChange(ByVal lSymbolHandle As Integer, ByVal nNumFields As Short, _
                ByVal anFields() As enuField, ByVal avValues() As Object, ByVal bCorrection As Boolean)
    Sub OnMultiFieldChange(ByVal lSymbolHandle As Integer, ByVal nNumFieldChanges As Integer, _
                            ByVal atFieldChanges() As t_RTFieldChange)
    Sub OnServerCorrection(ByVal sCountry As String, ByVal sExchange As String, _
                ByVal nSymbolType As enuSymbolType, ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, _
                ByVal nCompression As Short)
End Interface
