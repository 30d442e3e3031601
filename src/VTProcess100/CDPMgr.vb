Imports DravoNo

''' <summary>
''' The program's data manager: the symbols' price series (GetDP), real-time records and quote fields
''' from its data server, and the registrations of the clients notified of a symbol's bars and trades
''' (Notify, NotifyTicks) or of every symbol's (AddNotify, AddNotifyTicks). Each symbol it opens is
''' registered in the symbol manager until it frees it.
''' </summary>
<ComClass(CDPMgrClassID, CDPMgrInterfaceID)> _
Public Class CDPMgr
    Implements IDataManager, IOTDPMgr

    ''' <summary>
    ''' The client name given to each CSymbol this manager registers in the symbol manager.
    ''' </summary>
    Private Const CLIENT_NAME As String = "DataManager"

    Private ReadOnly moServer As CDataServer
    Private ReadOnly moSymbolMgr As CSymbolMgr
    ''' <summary>The records this manager holds, with the CSymbol that registers each in the symbol manager.</summary>
    Private ReadOnly mcolHeld As New Dictionary(Of String, KeyValuePair(Of CRTData, CSymbol))(StringComparer.OrdinalIgnoreCase)
    ''' <summary>The symbols FreeDataObjects let go, which ObtainDataObjects takes back.</summary>
    Private ReadOnly mcolFreed As New List(Of CSymbol)
    ''' <summary>
    ''' The all-symbol clients: Obtain attaches each one to every record it opens. This list and
    ''' mcolNotifyTicks are guarded by the mcolHeld lock, not their own, so that adding a client and
    ''' opening a symbol cannot interleave.
    ''' </summary>
    Private ReadOnly mcolNotify As New List(Of IOTDataNotify)
    Private ReadOnly mcolNotifyTicks As New List(Of IOTDataNotifyTicks)

    ''' <summary>
    ''' Without arguments the manager builds its own data server and symbol manager. The
    ''' two-argument form accepts Nothing for the symbol manager; every call to it is guarded.
    ''' </summary>
    Public Sub New()
        Me.New(New CDataServer, New CSymbolMgr)
    End Sub

    Public Sub New(ByVal oServer As CDataServer, ByVal oSymbolMgr As CSymbolMgr)
        moServer = oServer
        moSymbolMgr = oSymbolMgr
    End Sub

    Public ReadOnly Property DataServer() As CDataServer
        Get
            Return moServer
        End Get
    End Property

    Public Sub ObtainDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IDataManager.ObtainDataObject
        Obtain(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    ''' <summary>The symbol's record, held by this manager from the first call until it is freed.</summary>
    Private Function Obtain(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As CRTData
        ' The key is the data server's own symbol key, so records are matched the same way in this
        ' map and in the server.
        Dim sKey As String = CDataServer.SymbolKey(sSymbol, sCountry, sExchange, nSymbolType)
        Dim oHeld As KeyValuePair(Of CRTData, CSymbol)
        Dim oSymbol As CSymbol

        SyncLock mcolHeld
            ' A symbol already held returns its record without another server reference. One
            ' FreeDataObject therefore releases it however many times it was obtained.
            If mcolHeld.TryGetValue(sKey, oHeld) Then Return oHeld.Key
            oSymbol = New CSymbol(sSymbol, sCountry, sExchange, nSymbolType, CLIENT_NAME)
            ' The server reference is taken with Me as its client. FreeDataObject releases it with
            ' the same client, so the two calls balance.
            oHeld = New KeyValuePair(Of CRTData, CSymbol)(moServer.GetReference(sSymbol, sCountry, sExchange, nSymbolType, Me), oSymbol)
            mcolHeld.Add(sKey, oHeld)
            If moSymbolMgr IsNot Nothing Then moSymbolMgr.AddSymbolObjectReference(oSymbol)
            ' Clients registered earlier through AddNotify or AddNotifyTicks are attached here. A
            ' symbol opened after them notifies them too.
            For Each oNotify As IOTDataNotify In mcolNotify
                moServer.AddNotify(oHeld.Key, oNotify, Nothing)
            Next
            For Each oNotifyTicks As IOTDataNotifyTicks In mcolNotifyTicks
                moServer.AddNotify(oHeld.Key, Nothing, oNotifyTicks)
            Next
        End SyncLock
        Return oHeld.Key
    End Function

    Public Sub FreeDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IDataManager.FreeDataObject
        Dim sKey As String = CDataServer.SymbolKey(sSymbol, sCountry, sExchange, nSymbolType)
        Dim oHeld As KeyValuePair(Of CRTData, CSymbol)

        ' An unknown or already-freed symbol returns quietly, so freeing twice is harmless.
        SyncLock mcolHeld
            If Not mcolHeld.TryGetValue(sKey, oHeld) Then Exit Sub
            ' The entry leaves the map first, then the all-symbol clients are detached. Only then
            ' is the server reference released and the CSymbol deregistered and disposed, so the
            ' record is released by its holder.
            mcolHeld.Remove(sKey)
            For Each oNotify As IOTDataNotify In mcolNotify
                moServer.RemoveNotify(oHeld.Key, oNotify, Nothing)
            Next
            For Each oNotifyTicks As IOTDataNotifyTicks In mcolNotifyTicks
                moServer.RemoveNotify(oHeld.Key, Nothing, oNotifyTicks)
            Next
            moServer.FreeReference(oHeld.Key, Me)
            If moSymbolMgr IsNot Nothing Then moSymbolMgr.RemoveSymbolObjectReference(oHeld.Value)
            oHeld.Value.Dispose()
        End SyncLock
    End Sub

    ''' <summary>Frees every symbol this manager holds; ObtainDataObjects takes them back.</summary>
    Public Sub FreeDataObjects() Implements IDataManager.FreeDataObjects
        ' A snapshot is taken because FreeDataObject removes entries from mcolHeld. Enumerating
        ' the live dictionary while it shrinks would throw.
        Dim colHeld As List(Of CSymbol)
        SyncLock mcolHeld
            colHeld = mcolHeld.Values.Select(Function(o) o.Value).ToList()
        End SyncLock
        For Each oSymbol As CSymbol In colHeld
            FreeDataObject(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymType)
        Next
        ' The freed symbols are kept for ObtainDataObjects. A second call with nothing held in
        ' between adds nothing, because the snapshot is then empty.
        SyncLock mcolFreed
            mcolFreed.AddRange(colHeld)
        End SyncLock
    End Sub

    Public Sub ObtainDataObjects() Implements IDataManager.ObtainDataObjects
        Dim colFreed As List(Of CSymbol)
        ' The list is copied and cleared under its lock before any symbol is reopened. A repeated
        ' call then reopens nothing, and Obtain returns at once for a symbol already held again.
        SyncLock mcolFreed
            colFreed = New List(Of CSymbol)(mcolFreed)
            mcolFreed.Clear()
        End SyncLock
        For Each oSymbol As CSymbol In colFreed
            Obtain(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymType)
        Next
    End Sub

    ''' <summary>
    ''' Only looks; unlike GetDataObject and GetDP, it never opens the symbol.
    ''' </summary>
    Public Function ContainsDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IDataManager.ContainsDataObject
        SyncLock mcolHeld
            Return mcolHeld.ContainsKey(CDataServer.SymbolKey(sSymbol, sCountry, sExchange, nSymbolType))
        End SyncLock
    End Function

    Public Function GetDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOTRTData Implements IDataManager.GetDataObject
        ' Opening is a side effect: the symbol stays held until FreeDataObject, so a plain lookup
        ' keeps its data alive.
        Return Obtain(sSymbol, sCountry, sExchange, nSymbolType)
    End Function

    ''' <summary>The symbol's bars are read from the feed again at its next GetDP (CRTData.Reload).</summary>
    Public Sub ReloadDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        Obtain(sSymbol, sCountry, sExchange, nSymbolType).Reload()
    End Sub

    ''' <summary>The symbol's series in the periodicity and compression (CRTData.GetDP); Nothing when the feed has none.</summary>
    Public Function GetDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase Implements IDataManager.GetDP
        ' The symbol is held from here on, as in GetDataObject. A Nothing series still leaves the
        ' symbol held.
        Return Obtain(sSymbol, sCountry, sExchange, nSymbolType).GetDP(nPeriodicity, nCompression)
    End Function

    Public Function GetRTFieldValue(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nRTField As enuField, ByVal bRealTime As Boolean, ByRef dTimeStamp As Date) As Double Implements IDataManager.GetRTFieldValue
        Return GetRTFieldValueEx(Obtain(sSymbol, sCountry, sExchange, nSymbolType), nRTField, bRealTime, dTimeStamp)
    End Function

    ''' <summary>
    ''' The field of the symbol's last quote (bRealTime), time-stamped with its last trade; otherwise
    ''' the field of its last daily bar, stamped with the bar's date.
    ''' </summary>
    Public Function GetRTFieldValueEx(ByVal oRTData As IOTRTData, ByVal nRTField As enuField, ByVal bRealTime As Boolean, ByRef dTimeStamp As Date) As Double Implements IDataManager.GetRTFieldValueEx
        Dim oRec As CRTData = TryCast(oRTData, CRTData)
        Dim oDP As CDP
        Dim nLast As Integer

        ' A record that is not a CRTData gives 0 and leaves dTimeStamp as the caller passed it.
        If oRec Is Nothing Then Return 0
        oDP = oRec.GetDP(enuPeriodicity.enuPeriodDaily, 1)
        ' With no daily bars the quote is used even when bRealTime is False. The stamp is then the
        ' last trade time, not a bar date.
        If bRealTime OrElse oDP Is Nothing OrElse oDP.NumRec = 0 Then
            dTimeStamp = oRec.TradeTime
            Return oRec.GetRTFieldDouble(nRTField)
        End If
        nLast = oDP.NumRec - 1
        dTimeStamp = oDP.Date(nLast)
        Select Case nRTField
            Case enuField.enuFieldOpen
                Return oDP.Open(nLast)
            Case enuField.enuFieldHigh
                Return oDP.High(nLast)
            Case enuField.enuFieldLow
                Return oDP.Low(nLast)
            Case enuField.enuFieldLast, enuField.enuFieldClose
                Return oDP.Close(nLast)
            Case enuField.enuFieldPrevClose
                ' The previous close is the bar before the last. With a single bar (nLast = 0)
                ' there is none, so 0 is returned.
                Return If(nLast > 0, oDP.Close(nLast - 1), 0)
            Case enuField.enuFieldVolume
                Return oDP.Volume(nLast)
            ' Fields with no bar equivalent always come from the quote, but keep the bar's date as
            ' their stamp.
            Case Else
                Return oRec.GetRTFieldDouble(nRTField)
        End Select
    End Function

    ''' <summary>
    ''' The series' last record, its date and close; for a broker (bBroker) the close is the symbol's
    ''' last trade when one came in the last record's period.
    ''' </summary>
    Public Sub GetLastBarInfo(ByVal oDP As CNSDPBase, ByVal bBroker As Boolean, ByRef nEndRec As Integer, ByRef dEndDate As Date, ByRef dLastClose As Double) Implements IDataManager.GetLastBarInfo
        Dim oCDP As CDP = TryCast(oDP, CDP)

        ' An empty series gives nEndRec = -1 and leaves dEndDate and dLastClose as the caller
        ' passed them, so callers must test nEndRec first.
        nEndRec = oDP.NumRec - 1
        If nEndRec < 0 Then Exit Sub
        dEndDate = oDP.Date(nEndRec)
        dLastClose = oDP.Close(nEndRec)
        ' The trade must be no older than the last bar's date. For a daily bar dated midnight, a
        ' trade at 10:30 that day qualifies: the close becomes the last trade price and the end
        ' date becomes 10:30, not midnight. Series that are not CDP never take this path.
        If bBroker AndAlso oCDP IsNot Nothing AndAlso oCDP.RTData.TradeTime >= dEndDate Then
            dLastClose = oCDP.RTData.GetRTFieldDouble(enuField.enuFieldLast)
            dEndDate = oCDP.RTData.TradeTime
        End If
    End Sub

    ''' <summary>
    ''' The symbol with what it leaves empty (country, exchange, type) taken from the reference symbol (an exchange neither names is empty).
    ''' False when the feed has no bars for it.
    ''' </summary>
    Public Function ResolveSymbol(ByRef tSymbolToResolve As tSymbol, ByRef tRefSymbol As tSymbol, ByRef tSymbolResolved As tSymbol) As Boolean Implements IDataManager.ResolveSymbol, IOTDPMgr.ResolveSymbol
        ' Works on a copy; tSymbolToResolve itself is not changed.
        tSymbolResolved = tSymbolToResolve
        ' The country is copied from the reference even when the reference's is empty or Nothing.
        ' The exchange is forced to an empty string instead of Nothing.
        If String.IsNullOrEmpty(tSymbolResolved.sCountry) Then tSymbolResolved.sCountry = tRefSymbol.sCountry
        If String.IsNullOrEmpty(tSymbolResolved.sExchange) Then tSymbolResolved.sExchange = If(tRefSymbol.sExchange, String.Empty)
        If tSymbolResolved.nSymbolType = enuSymbolType.enuSymbolTypeInvalid Then tSymbolResolved.nSymbolType = tRefSymbol.nSymbolType
        ' With no display symbol the plain symbol is shown.
        If String.IsNullOrEmpty(tSymbolResolved.sDisplaySymbol) Then tSymbolResolved.sDisplaySymbol = tSymbolResolved.sSymbol
        ' An empty symbol is False without asking the server. Otherwise the answer is the server's
        ' HasSymbol; the fields are filled in either way.
        Return Not String.IsNullOrEmpty(tSymbolResolved.sSymbol) AndAlso moServer.HasSymbol(tSymbolResolved.sSymbol)
    End Function

    ''' <summary>Registers a client notified of the bars of every symbol this manager holds.</summary>
    Public Sub AddNotify(ByVal oDataNotify As IOTDataNotify) Implements IDataManager.AddNotify
        ' The held-symbols lock is taken so that Obtain cannot open a symbol between adding the
        ' client and attaching it to the held records. A client already registered is ignored, so
        ' it is never attached twice.
        SyncLock mcolHeld
            If mcolNotify.Contains(oDataNotify) Then Exit Sub
            mcolNotify.Add(oDataNotify)
            ' Attaches the new client to every symbol held now; symbols opened later get it in
            ' Obtain.
            For Each oHeld As KeyValuePair(Of CRTData, CSymbol) In mcolHeld.Values
                moServer.AddNotify(oHeld.Key, oDataNotify, Nothing)
            Next
        End SyncLock
    End Sub

    Public Sub AddNotifyTicks(ByVal oDataNotify As IOTDataNotifyTicks) Implements IDataManager.AddNotifyTicks
        SyncLock mcolHeld
            If mcolNotifyTicks.Contains(oDataNotify) Then Exit Sub
            mcolNotifyTicks.Add(oDataNotify)
            For Each oHeld As KeyValuePair(Of CRTData, CSymbol) In mcolHeld.Values
                moServer.AddNotify(oHeld.Key, Nothing, oDataNotify)
            Next
        End SyncLock
    End Sub

    Public Sub RemoveNotify(ByVal oDataNotify As IOTDataNotify) Implements IDataManager.RemoveNotify
        SyncLock mcolHeld
            ' Removing an unregistered client is not an error. The detach below still runs for
            ' every held record.
            mcolNotify.Remove(oDataNotify)
            For Each oHeld As KeyValuePair(Of CRTData, CSymbol) In mcolHeld.Values
                moServer.RemoveNotify(oHeld.Key, oDataNotify, Nothing)
            Next
        End SyncLock
    End Sub

    Public Sub RemoveNotifyTicks(ByVal oDataNotify As IOTDataNotifyTicks) Implements IDataManager.RemoveNotifyTicks
        SyncLock mcolHeld
            mcolNotifyTicks.Remove(oDataNotify)
            For Each oHeld As KeyValuePair(Of CRTData, CSymbol) In mcolHeld.Values
                moServer.RemoveNotify(oHeld.Key, Nothing, oDataNotify)
            Next
        End SyncLock
    End Sub

    ''' <summary>Registers a client notified of the symbol's bars; the manager holds the symbol from now on.</summary>
    Public Sub Notify(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotify) Implements IDataManager.Notify
        ' Registering a client opens and holds the symbol. UnNotify detaches the client but does
        ' not free the symbol; only FreeDataObject does.
        moServer.AddNotify(Obtain(sSymbol, sCountry, sExchange, nSymbolType), oDataNotify, Nothing)
    End Sub

    Public Sub NotifyTicks(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotifyTicks) Implements IDataManager.NotifyTicks
        moServer.AddNotify(Obtain(sSymbol, sCountry, sExchange, nSymbolType), Nothing, oDataNotify)
    End Sub

    Public Sub UnNotify(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotify) Implements IDataManager.UnNotify
        Dim oHeld As KeyValuePair(Of CRTData, CSymbol)
        SyncLock mcolHeld
            ' A symbol not held is ignored rather than opened just to detach a client.
            If mcolHeld.TryGetValue(CDataServer.SymbolKey(sSymbol, sCountry, sExchange, nSymbolType), oHeld) Then moServer.RemoveNotify(oHeld.Key, oDataNotify, Nothing)
        End SyncLock
    End Sub

    Public Sub UnNotifyTicks(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotifyTicks) Implements IDataManager.UnNotifyTicks
        Dim oHeld As KeyValuePair(Of CRTData, CSymbol)
        SyncLock mcolHeld
            If mcolHeld.TryGetValue(CDataServer.SymbolKey(sSymbol, sCountry, sExchange, nSymbolType), oHeld) Then moServer.RemoveNotify(oHeld.Key, Nothing, oDataNotify)
        End SyncLock
    End Sub

    ''' <summary>Lets go of every client and every symbol the manager holds.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SyncLock mcolHeld
            ' The lists are copied because RemoveNotify and RemoveNotifyTicks remove from them.
            ' Those calls take the mcolHeld lock again on this thread, which SyncLock allows.
            For Each oNotify As IOTDataNotify In New List(Of IOTDataNotify)(mcolNotify)
                RemoveNotify(oNotify)
            Next
            For Each oNotifyTicks As IOTDataNotifyTicks In New List(Of IOTDataNotifyTicks)(mcolNotifyTicks)
                RemoveNotifyTicks(oNotifyTicks)
            Next
        End SyncLock
        ' Every held symbol is released, and FreeDataObjects saves them in mcolFreed.
        FreeDataObjects()
        SyncLock mcolFreed
            ' The saved list is emptied so that a later ObtainDataObjects on this manager reopens
            ' nothing.
            mcolFreed.Clear()
        End SyncLock
    End Sub

End Class
