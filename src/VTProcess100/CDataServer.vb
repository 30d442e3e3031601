Imports DravoNo
Imports VTUtility100

''' <summary>
''' The program's data server over the vendor's feed: it hands out one CRTData per symbol to every
''' client that asks for it, counting the references (each GetReference is paired with a
''' FreeReference, and the record is dropped when the last client frees it), follows the trades of
''' the symbols it holds while the feed is connected, and notifies the clients of each symbol, and
''' those registered for every symbol, of the trades and of the bars they change or add.
''' </summary>
<ComClass(CDataServerClassID, CDataServerInterfaceID)> _
Public Class CDataServer
    Implements IDataServer

    Private WithEvents moFeed As DataFeed.CDataFeed
    Private ReadOnly mcolRecords As New Dictionary(Of String, CRTData)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolNotify As New List(Of IOTDataNotify)
    Private ReadOnly mcolNotifyTicks As New List(Of IOTDataNotifyTicks)
    Private mbUIDetectorFeatureEnabled As Boolean

    ''' <summary>A server with no data folder serves nothing until one is given (Initialize).</summary>
    Public Sub New()
        Me.New(String.Empty)
    End Sub

    Public Sub New(ByVal sDataFolder As String)
        moFeed = New DataFeed.CDataFeed(sDataFolder)
    End Sub

    ''' <summary>The feed's data folder from the program's settings (section "Data Feed", item "Data Folder").</summary>
    Public Shared Function DataFolderSetting(ByVal oIni As CIni) As String
        Return oIni.LoadString("Data Feed", "Data Folder", IO.Path.Combine(modAppUtils.AppPath, "Data"))
    End Function

    Friend ReadOnly Property Feed() As DataFeed.CDataFeed
        Get
            Return moFeed
        End Get
    End Property

    Public ReadOnly Property DataFolder() As String
        Get
            Return moFeed.DataFolder
        End Get
    End Property

    ''' <summary>Connects the feed: from now on the trades of the symbols held reach their clients. False when the data folder is missing.</summary>
    Public Function Connect() As Boolean
        Return moFeed.Connect()
    End Function

    Public Sub Disconnect()
        moFeed.Disconnect()
    End Sub

    Public ReadOnly Property Connected() As Boolean
        Get
            Return moFeed.Connected
        End Get
    End Property

    ''' <summary>True while no trades come in (the feed is not connected): the data ends with the last bar of the files.</summary>
    Public ReadOnly Property EOD() As Boolean
        Get
            Return Not moFeed.Connected
        End Get
    End Property

    ''' <summary>
    ''' True when the server holds data of the period: the feed's bars give the daily and longer
    ''' periods; intraday bars are made from the trades, while the feed is connected.
    ''' </summary>
    Public Function PCLoaded(ByVal oPeriod As CPeriod) As Boolean
        If Not oPeriod.TimeBased Then Return False
        Return Not oPeriod.Intraday OrElse moFeed.Connected
    End Function

    Public Function PCLoadedEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean Implements IDataServer.PCLoadedEx
        Return PCLoaded(New CPeriod(nPeriodicity, nCompression))
    End Function

    Public Property UIDetectorFeatureEnabled() As Boolean Implements IDataServer.UIDetectorFeatureEnabled
        Get
            Return mbUIDetectorFeatureEnabled
        End Get
        Set(ByVal value As Boolean)
            mbUIDetectorFeatureEnabled = value
        End Set
    End Property

    Default Public ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IPeriod Implements IDataServer.Period
        Get
            Return New CPeriod(nPeriodicity, nCompression)
        End Get
    End Property

    ''' <summary>True while the feed is connected: it then builds intraday bars from the trades.</summary>
    Public ReadOnly Property IntradayDataFeed() As Boolean Implements IDataServer.IntradayDataFeed
        Get
            Return moFeed.Connected
        End Get
    End Property

    ''' <summary>True pauses the trades (they wait in the feed), False resumes them.</summary>
    Public Sub Pause(ByVal bPaused As Boolean) Implements IDataServer.Pause
        moFeed.Paused = bPaused
    End Sub

    ''' <summary>The trades of a symbol of the highest priority are read before the others'.</summary>
    Public Sub SetSymbolPriority(ByVal sSymbol As String, ByVal Country As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sSource As String, ByVal nPriorityTo As enuEventPriority) Implements IDataServer.SetSymbolPriority
        moFeed.SetPriority(sSymbol, nPriorityTo = enuEventPriority.enuPriorityHighest)
    End Sub

    ''' <summary>The key under which the servers keep what they hand out for one symbol.</summary>
    Friend Shared Function SymbolKey(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return sSymbol & "|" & sCountry & "|" & sExchange & "|" & CInt(nSymbolType)
    End Function

    Public Function ContainsData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IDataServer.ContainsData
        SyncLock mcolRecords
            Return mcolRecords.ContainsKey(SymbolKey(sSymbol, sCountry, sExchange, nSymbolType))
        End SyncLock
    End Function

    ''' <summary>The symbols whose bars the feed has (a file SYMBOL.csv each in its data folder), in order.</summary>
    Public Function Symbols() As List(Of String)
        If Not IO.Directory.Exists(DataFolder) Then Return New List(Of String)
        Return IO.Directory.GetFiles(DataFolder, "*.csv").Select(Function(s) IO.Path.GetFileNameWithoutExtension(s)).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase).ToList()
    End Function

    ''' <summary>True when the feed has bars for the symbol.</summary>
    Public Function HasSymbol(ByVal sSymbol As String) As Boolean
        Return moFeed.HasSymbol(sSymbol)
    End Function

    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
            ByVal nSymbolType As enuSymbolType, ByVal oClient As Object) As CRTData
        Dim sKey As String = SymbolKey(sSymbol, sCountry, sExchange, nSymbolType)
        Dim oRec As CRTData = Nothing
        SyncLock mcolRecords
            If Not mcolRecords.TryGetValue(sKey, oRec) Then
                oRec = New CRTData(Me, sSymbol, sCountry, sExchange, nSymbolType)
                mcolRecords.Add(sKey, oRec)
                moFeed.Subscribe(sSymbol)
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
            If oRec.mnReferences = 0 Then
                mcolRecords.Remove(sKey)
                If RecordsOf(oRec.Symbol).Count = 0 Then moFeed.Unsubscribe(oRec.Symbol)
            End If
        End SyncLock
    End Sub

    ''' <summary>The periodicities and compressions of the series loaded for the records held; gives their number.</summary>
    Public Function LoadedPCs(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short) As Integer
        Dim colPeriods As New SortedSet(Of Tuple(Of enuPeriodicity, Short))
        Dim colRecords As List(Of CRTData)
        SyncLock mcolRecords
            colRecords = New List(Of CRTData)(mcolRecords.Values)
        End SyncLock
        For Each oRec As CRTData In colRecords
            For Each oDP As CDP In oRec.LoadedDPs()
                colPeriods.Add(Tuple.Create(oDP.Periodicity, oDP.Compression))
            Next
        Next
        anPeriodicities = colPeriods.Select(Function(o) o.Item1).ToArray()
        anCompressions = colPeriods.Select(Function(o) o.Item2).ToArray()
        Return colPeriods.Count
    End Function

    ''' <summary>A reference to the symbol's record, with the clients to notify of its bars and of its trades (either may be Nothing).</summary>
    Public Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks) As IOTRTData Implements IDataServer.GetDataReference
        Dim oRec As CRTData = GetReference(sSymbol, sCountry, sExchange, nSymbolType, If(CObj(oNotify), oNotifyTicks))
        AddNotify(oRec, oNotify, oNotifyTicks)
        Return oRec
    End Function

    Public Sub FreeDataReference(ByVal oData As IOTRTData, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks) Implements IDataServer.FreeDataReference
        Dim oRec As CRTData = TryCast(oData, CRTData)
        If oRec Is Nothing Then Exit Sub
        RemoveNotify(oRec, oNotify, oNotifyTicks)
        FreeReference(oRec, If(CObj(oNotify), oNotifyTicks))
    End Sub

    ''' <summary>Adds clients notified of the symbol's bars and trades; Nothing leaves that kind out.</summary>
    Public Sub AddNotify(ByVal oRec As CRTData, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks)
        SyncLock oRec.mcolNotify
            If oNotify IsNot Nothing AndAlso Not oRec.mcolNotify.Contains(oNotify) Then oRec.mcolNotify.Add(oNotify)
            If oNotifyTicks IsNot Nothing AndAlso Not oRec.mcolNotifyTicks.Contains(oNotifyTicks) Then oRec.mcolNotifyTicks.Add(oNotifyTicks)
        End SyncLock
    End Sub

    Public Sub RemoveNotify(ByVal oRec As CRTData, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks)
        SyncLock oRec.mcolNotify
            If oNotify IsNot Nothing Then oRec.mcolNotify.Remove(oNotify)
            If oNotifyTicks IsNot Nothing Then oRec.mcolNotifyTicks.Remove(oNotifyTicks)
        End SyncLock
    End Sub

    ''' <summary>Adds clients notified of the bars and trades of every symbol held.</summary>
    Public Sub AddNotifyAll(ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks)
        SyncLock mcolNotify
            If oNotify IsNot Nothing AndAlso Not mcolNotify.Contains(oNotify) Then mcolNotify.Add(oNotify)
            If oNotifyTicks IsNot Nothing AndAlso Not mcolNotifyTicks.Contains(oNotifyTicks) Then mcolNotifyTicks.Add(oNotifyTicks)
        End SyncLock
    End Sub

    Public Sub RemoveNotifyAll(ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks)
        SyncLock mcolNotify
            If oNotify IsNot Nothing Then mcolNotify.Remove(oNotify)
            If oNotifyTicks IsNot Nothing Then mcolNotifyTicks.Remove(oNotifyTicks)
        End SyncLock
    End Sub

    ''' <summary>The records held for a ticker, whatever their country, exchange and type.</summary>
    Private Function RecordsOf(ByVal sSymbol As String) As List(Of CRTData)
        SyncLock mcolRecords
            Return mcolRecords.Values.Where(Function(oRec) String.Equals(oRec.Symbol, sSymbol, StringComparison.OrdinalIgnoreCase)).ToList()
        End SyncLock
    End Function

    ''' <summary>
    ''' The feed's trades of one symbol: each record of the symbol takes them; then its clients and
    ''' those of every symbol hear of each series' new bars (NotifyBars) or changed bar (NotifyChange),
    ''' of each trade (NotifyTick) and of the trades together (NotifyTrades).
    ''' </summary>
    Private Sub moFeed_Trades(ByVal sSymbol As String, ByVal adTimes() As Date, ByVal afPrices() As Single, ByVal afSizes() As Single) Handles moFeed.Trades
        Dim colNotify As List(Of IOTDataNotify)
        Dim colNotifyTicks As List(Of IOTDataNotifyTicks)
        Dim colNewBars As Dictionary(Of CDP, Integer)

        For Each oRec As CRTData In RecordsOf(sSymbol)
            colNewBars = oRec.AddTrades(adTimes, afPrices, afSizes)
            SyncLock mcolNotify
                colNotify = New List(Of IOTDataNotify)(mcolNotify)
                colNotifyTicks = New List(Of IOTDataNotifyTicks)(mcolNotifyTicks)
            End SyncLock
            SyncLock oRec.mcolNotify
                colNotify.AddRange(oRec.mcolNotify.Where(Function(o) Not colNotify.Contains(o)))
                colNotifyTicks.AddRange(oRec.mcolNotifyTicks.Where(Function(o) Not colNotifyTicks.Contains(o)))
            End SyncLock

            For Each oNotify As IOTDataNotify In colNotify
                Try
                    For Each oNewBars As KeyValuePair(Of CDP, Integer) In colNewBars
                        If oNewBars.Value > 0 Then
                            oNotify.NotifyBars(oRec, oNewBars.Key.Periodicity, oNewBars.Key.Compression, oNewBars.Value)
                        Else
                            oNotify.NotifyChange(oRec, enuDataChangedType.enuRTData_DPChanged, oNewBars.Key.Periodicity, oNewBars.Key.Compression)
                        End If
                    Next
                    For i As Integer = 0 To adTimes.Length - 1
                        oNotify.NotifyTick(oRec, True, i = adTimes.Length - 1)
                    Next
                Catch ex As Exception
                    modOTError.LogException(ex, False)
                End Try
            Next
            For Each oNotifyTicks As IOTDataNotifyTicks In colNotifyTicks
                Try
                    For i As Integer = 0 To adTimes.Length - 1
                        oNotifyTicks.NotifyTick(oRec, True, i = adTimes.Length - 1)
                    Next
                    oNotifyTicks.NotifyTrades(oRec, CType(afPrices.Clone(), Single()), CType(adTimes.Clone(), Date()))
                Catch ex As Exception
                    modOTError.LogException(ex, False)
                End Try
            Next
        Next
    End Sub

End Class
