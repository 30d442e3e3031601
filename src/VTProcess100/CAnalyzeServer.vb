Imports DravoNo

''' <summary>
''' The program's analysis manager. It hands out the one CAnalyze of each symbol, and on each new bar
''' of a symbol that the data server holds it analyses the bars that the new one completed: the
''' patterns of the pattern libraries (through the pattern manager) and the vote lines registered for
''' the symbol in that period; each registered INSAnalyzeNotify hears of the patterns found
''' (NotifyPattern) and of the signal (NotifyVote). It is the program's strategy manager too
''' (modUtilityMain.goVote): the strategies are those of the registered vote lines.
''' </summary>
<ComClass(CAnalyzeServerClassID, CAnalyzeServerInterfaceID)> _
Public Class CAnalyzeServer
    Implements IAnalyzeManager, IOTDataNotify, VTUtility100.IStrategyManager

    Private ReadOnly mcolAnalyses As New Dictionary(Of String, CAnalyze)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolNotify As New List(Of INSAnalyzeNotify)
    Private ReadOnly moServer As CDataServer
    Private ReadOnly moPatternMgr As VTPatternEngine100.CPatternManager
    Private msProfileName As String = String.Empty

    Public Sub New()
        Me.New(Nothing, Nothing)
    End Sub

    ''' <summary>Analyses the new bars of the server's symbols with the pattern manager's patterns (either may be Nothing).</summary>
    Public Sub New(ByVal oServer As CDataServer, ByVal oPatternMgr As VTPatternEngine100.CPatternManager)
        moServer = oServer
        moPatternMgr = oPatternMgr
        If moServer IsNot Nothing Then moServer.AddNotifyAll(Me, Nothing)
    End Sub

    ''' <summary>The profile named in the notifications.</summary>
    Public Property ProfileName() As String
        Get
            Return msProfileName
        End Get
        Set(ByVal value As String)
            msProfileName = value
        End Set
    End Property

    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
            ByVal nSymbolType As enuSymbolType, ByVal oClient As Object) As CAnalyze
        Dim sKey As String = CDataServer.SymbolKey(sSymbol, sCountry, sExchange, nSymbolType)
        Dim oAnalyze As CAnalyze = Nothing
        SyncLock mcolAnalyses
            If Not mcolAnalyses.TryGetValue(sKey, oAnalyze) Then
                oAnalyze = New CAnalyze(sSymbol, sCountry, sExchange, nSymbolType)
                mcolAnalyses.Add(sKey, oAnalyze)
            End If
        End SyncLock
        Return oAnalyze
    End Function

    ''' <summary>The analyses handed out so far.</summary>
    Public Function Analyses() As List(Of CAnalyze)
        SyncLock mcolAnalyses
            Return New List(Of CAnalyze)(mcolAnalyses.Values)
        End SyncLock
    End Function

    ''' <summary>The strategies of the vote lines registered for any symbol, sorted by name.</summary>
    Public Function GetStrategyNames(ByRef asStrategyNames() As String) As Integer Implements VTUtility100.IStrategyManager.GetStrategyNames
        Dim colNames As New SortedSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each oAnalyze As CAnalyze In Analyses()
            colNames.UnionWith(oAnalyze.Strategies())
        Next
        colNames.Remove(String.Empty)
        asStrategyNames = colNames.ToArray()
        Return asStrategyNames.Length
    End Function

    Public Sub Notify(ByVal oNotify As INSAnalyzeNotify) Implements IAnalyzeManager.Notify
        SyncLock mcolNotify
            If Not mcolNotify.Contains(oNotify) Then mcolNotify.Add(oNotify)
        End SyncLock
    End Sub

    Public Sub UnNotify(ByVal oNotify As INSAnalyzeNotify) Implements IAnalyzeManager.UnNotify
        SyncLock mcolNotify
            mcolNotify.Remove(oNotify)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Analyses bar nRec of the symbol's series: the patterns that end on it and the signal of the
    ''' vote lines registered for its period, and notifies the clients of what it finds.
    ''' </summary>
    Public Sub Analyze(ByVal oDP As CNSDPBase, ByVal nRec As Integer)
        Dim oAnalyze As CAnalyze = GetReference(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, Me)
        Dim atPatterns() As TypePatternInfo = New TypePatternInfo() {}
        Dim tSignal As CAnalyze.TypeSignal?
        Dim colNotify As List(Of INSAnalyzeNotify)

        If moPatternMgr IsNot Nothing Then atPatterns = moPatternMgr.FindPatterns(oDP, nRec, nRec)
        oAnalyze.SetPatterns(oDP.Periodicity, oDP.Compression, atPatterns)
        tSignal = oAnalyze.Vote(oDP.Periodicity, oDP.Compression, nRec)

        SyncLock mcolNotify
            colNotify = New List(Of INSAnalyzeNotify)(mcolNotify)
        End SyncLock
        For Each oNotify As INSAnalyzeNotify In colNotify
            Try
                If atPatterns.Length > 0 Then oNotify.NotifyPattern(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, msProfileName, CType(atPatterns.Clone(), TypePatternInfo()))
                If tSignal.HasValue Then
                    With tSignal.Value
                        oNotify.NotifyVote(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, msProfileName, .sStrategy, _
                                           .nSignalCurrent, CShort(.nVoteCurrent), .nSignalPrevious, CShort(.nVotePrevious), .nVoteCurrent, .nVotePrevious, .nSignalCurrent, .nSignalPrevious)
                    End With
                End If
            Catch ex As Exception
                modOTError.LogException(ex, False)
            End Try
        Next
    End Sub

    Private ReadOnly Property Name() As String Implements IOTDataNotify.Name
        Get
            Return "AnalyzeServer"
        End Get
    End Property

    Private ReadOnly Property IsChart() As Boolean Implements IOTDataNotify.IsChart
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' nNumBars new bars complete the bars before them: each of those is analysed; then the clients
    ''' that follow many symbols at once (the trade throttle) hear that the analysis was renewed
    ''' (NotifyThrottle).
    ''' </summary>
    Private Sub NotifyBars(ByVal oRTData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars
        Dim oDP As CNSDPBase = TryCast(oRTData.DP(nPeriodicity, nCompression), CNSDPBase)
        Dim colNotify As List(Of INSAnalyzeNotify)
        If oDP Is Nothing Then Exit Sub
        For nRec As Integer = Math.Max(0, oDP.NumRec - 1 - nNumBars) To oDP.NumRec - 2
            Analyze(oDP, nRec)
        Next
        SyncLock mcolNotify
            colNotify = New List(Of INSAnalyzeNotify)(mcolNotify)
        End SyncLock
        For Each oNotify As INSAnalyzeNotify In colNotify
            Try
                oNotify.NotifyThrottle()
            Catch ex As Exception
                modOTError.LogException(ex, False)
            End Try
        Next
    End Sub

    Private Sub NotifyChange(ByVal oRTData As IOTRTData, ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTDataNotify.NotifyChange
    End Sub

    Private Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotify.NotifyTick
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If moServer IsNot Nothing Then moServer.RemoveNotifyAll(Me, Nothing)
        SyncLock mcolNotify
            mcolNotify.Clear()
        End SyncLock
    End Sub

End Class
