Imports DravoNo

''' <summary>
''' The analysis of one symbol, handed out by CAnalyzeServer: the vote lines registered for the
''' symbol, and for each periodicity and compression the signal and the patterns found on its last
''' complete bar.
''' </summary>
<ComClass(CAnalyzeClassID, CAnalyzeInterfaceID)> _
Public Class CAnalyze
    Implements IAnalyze

    ''' <summary>A vote line registered for one strategy in one periodicity and compression.</summary>
    Private Class CVoteLine
        Friend sStrategy As String
        Friend nPeriodicity As enuPeriodicity
        Friend nCompression As Short
        Friend oVoteLine As CVoteLineBase
    End Class

    ''' <summary>The signal of one period on its last complete bar, and the bar before it.</summary>
    Friend Structure TypeSignal
        Friend sStrategy As String
        Friend nVoteCurrent As Integer
        Friend nVotePrevious As Integer
        Friend nSignalCurrent As enuSignals
        Friend nSignalPrevious As enuSignals
        Friend nBarsInTrade As Integer
    End Structure

    Private ReadOnly msSymbol As String
    Private ReadOnly msCountry As String
    Private ReadOnly msExchange As String
    Private ReadOnly mnSymbolType As enuSymbolType
    Private ReadOnly mcolVoteLines As New List(Of CVoteLine)
    Private ReadOnly mcolSignals As New Dictionary(Of String, TypeSignal)
    Private ReadOnly mcolPatterns As New Dictionary(Of String, TypePatternInfo())
    Private ReadOnly mcolSetups As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolDirtySetups As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
        Me.New(String.Empty, String.Empty, String.Empty, enuSymbolType.enuSymbolTypeInvalid)
    End Sub

    Friend Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
    End Sub

    Private Shared Function PeriodKey(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
        Return CStr(nPeriodicity) & "," & CStr(nCompression)
    End Function

    Public ReadOnly Property Symbol() As String Implements IAnalyze.Symbol
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property Country() As String Implements IAnalyze.Country
        Get
            Return msCountry
        End Get
    End Property

    Public ReadOnly Property Exchange() As String Implements IAnalyze.Exchange
        Get
            Return msExchange
        End Get
    End Property

    Public ReadOnly Property SymbolType() As enuSymbolType Implements IAnalyze.SymbolType
        Get
            Return mnSymbolType
        End Get
    End Property

    ''' <summary>True while a strategy's setup has been marked dirty and not set anew.</summary>
    Public ReadOnly Property BacktestOutOfDate() As Boolean Implements IAnalyze.BacktestOutOfDate
        Get
            SyncLock mcolSetups
                Return mcolDirtySetups.Count > 0
            End SyncLock
        End Get
    End Property

    ''' <summary>The setup data kept for a strategy in a period (empty when none); setting it clears its dirty mark.</summary>
    Default Public Property SetupData(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
        Get
            Dim sSetup As String = Nothing
            SyncLock mcolSetups
                mcolSetups.TryGetValue(sStrategy & "|" & PeriodKey(nPeriodicity, nCompression), sSetup)
            End SyncLock
            Return If(sSetup, String.Empty)
        End Get
        Set(ByVal value As String)
            Dim sKey As String = sStrategy & "|" & PeriodKey(nPeriodicity, nCompression)
            SyncLock mcolSetups
                mcolSetups(sKey) = value
                mcolDirtySetups.Remove(sKey)
            End SyncLock
        End Set
    End Property

    Private ReadOnly Property IAnalyze_SetupData(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String Implements IAnalyze.SetupData
        Get
            Return SetupData(sStrategy, nPeriodicity, nCompression)
        End Get
    End Property

    Public Property DirtySetup(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean Implements IAnalyze.DirtySetup
        Get
            SyncLock mcolSetups
                Return mcolDirtySetups.Contains(sStrategy & "|" & PeriodKey(nPeriodicity, nCompression))
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            Dim sKey As String = sStrategy & "|" & PeriodKey(nPeriodicity, nCompression)
            SyncLock mcolSetups
                If value Then mcolDirtySetups.Add(sKey) Else mcolDirtySetups.Remove(sKey)
            End SyncLock
        End Set
    End Property

    ''' <summary>Registers a strategy's vote line for the symbol in a period: its votes give the symbol's signal there.</summary>
    Public Sub AddVoteLine(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oVoteLine As CVoteLineBase)
        SyncLock mcolVoteLines
            mcolVoteLines.Add(New CVoteLine With {.sStrategy = sStrategy, .nPeriodicity = nPeriodicity, .nCompression = nCompression, .oVoteLine = oVoteLine})
        End SyncLock
    End Sub

    ''' <summary>The strategies of the vote lines registered for the symbol.</summary>
    Friend Function Strategies() As List(Of String)
        SyncLock mcolVoteLines
            Return mcolVoteLines.Select(Function(o) o.sStrategy).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        End SyncLock
    End Function

    Public Sub RemoveVoteLine(ByVal oVoteLine As CVoteLineBase)
        SyncLock mcolVoteLines
            mcolVoteLines.RemoveAll(Function(o) o.oVoteLine Is oVoteLine)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The signal on bar nRec of a period, from the votes of the vote lines registered for it (the
    ''' last registered strategy names it): long above 0, short below, none at 0. A new signal is one
    ''' whose direction the bar before did not have; Trading when it goes on; Exit when it ends.
    ''' Nothing when no vote line is registered for the period.
    ''' </summary>
    Friend Function Vote(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nRec As Integer) As TypeSignal?
        Dim colLines As List(Of CVoteLine)
        Dim tSignal As TypeSignal
        Dim nVote As Integer

        SyncLock mcolVoteLines
            colLines = mcolVoteLines.Where(Function(o) o.nPeriodicity = nPeriodicity AndAlso o.nCompression = nCompression).ToList()
        End SyncLock
        If colLines.Count = 0 Then Return Nothing

        tSignal.sStrategy = colLines(colLines.Count - 1).sStrategy
        tSignal.nVoteCurrent = colLines.Sum(Function(o) o.oVoteLine.Vote(nRec))
        tSignal.nVotePrevious = colLines.Sum(Function(o) o.oVoteLine.Vote(nRec - 1))
        tSignal.nSignalCurrent = SignalOf(tSignal.nVoteCurrent, tSignal.nVotePrevious)
        tSignal.nSignalPrevious = SignalOf(tSignal.nVotePrevious, colLines.Sum(Function(o) o.oVoteLine.Vote(nRec - 2)))
        If tSignal.nVoteCurrent <> 0 Then
            Do
                tSignal.nBarsInTrade += 1
                nVote = colLines.Sum(Function(o) o.oVoteLine.Vote(nRec - tSignal.nBarsInTrade))
            Loop While nRec - tSignal.nBarsInTrade >= 0 AndAlso Math.Sign(nVote) = Math.Sign(tSignal.nVoteCurrent)
        End If
        SyncLock mcolSignals
            mcolSignals(PeriodKey(nPeriodicity, nCompression)) = tSignal
        End SyncLock
        Return tSignal
    End Function

    Private Shared Function SignalOf(ByVal nVote As Integer, ByVal nVoteBefore As Integer) As enuSignals
        If nVote > 0 Then Return If(nVoteBefore > 0, enuSignals.enuSignalsTradingLong, enuSignals.enuSignalsLong)
        If nVote < 0 Then Return If(nVoteBefore < 0, enuSignals.enuSignalsTradingShort, enuSignals.enuSignalsShort)
        Return If(nVoteBefore <> 0, enuSignals.enuSignalsExit, enuSignals.enuSignalsNone)
    End Function

    ''' <summary>Keeps the patterns found on a period's last complete bar.</summary>
    Friend Sub SetPatterns(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal atPatterns() As TypePatternInfo)
        SyncLock mcolPatterns
            mcolPatterns(PeriodKey(nPeriodicity, nCompression)) = atPatterns
        End SyncLock
    End Sub

    ''' <summary>
    ''' The signal of the period's last analysed bar: the signal and its votes (the advance), the bars
    ''' the direction has lasted, the same for the bar before, the votes unmasked, and the strategy.
    ''' All 0 (none) before the period has been analysed. bDSS is not used: there is one signal a period.
    ''' </summary>
    Public Sub GetSignalInfo(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bDSS As Boolean, _
            ByRef lSignalCurrent As Integer, ByRef nCurrentAdv As Short, ByRef lBarsInTrade As Integer, _
            ByRef lSignalPreviousBar As Integer, ByRef nPreviousAdv As Short, ByRef nSignalCurrentUnMasked As Integer, _
            ByRef nSignalPreviousUnMasked As Integer, ByRef sStrategy As String, _
            ByRef nEnumSignalCurrent As enuSignals, ByRef nEnumSignalpreviousBar As enuSignals) Implements IAnalyze.GetSignalInfo
        Dim tSignal As TypeSignal
        SyncLock mcolSignals
            mcolSignals.TryGetValue(PeriodKey(nPeriodicity, nCompression), tSignal)
        End SyncLock
        lSignalCurrent = tSignal.nSignalCurrent
        nCurrentAdv = CShort(tSignal.nVoteCurrent)
        lBarsInTrade = tSignal.nBarsInTrade
        lSignalPreviousBar = tSignal.nSignalPrevious
        nPreviousAdv = CShort(tSignal.nVotePrevious)
        nSignalCurrentUnMasked = tSignal.nVoteCurrent
        nSignalPreviousUnMasked = tSignal.nVotePrevious
        sStrategy = If(tSignal.sStrategy, String.Empty)
        nEnumSignalCurrent = tSignal.nSignalCurrent
        nEnumSignalpreviousBar = tSignal.nSignalPrevious
    End Sub

    Public Sub GetPatternInfo(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef oPatternInfo() As TypePatternInfo) Implements IAnalyze.GetPatternInfo
        Dim atPatterns() As TypePatternInfo = Nothing
        SyncLock mcolPatterns
            mcolPatterns.TryGetValue(PeriodKey(nPeriodicity, nCompression), atPatterns)
        End SyncLock
        oPatternInfo = If(atPatterns, New TypePatternInfo() {})
    End Sub

    Public Function CurrentSignal(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer Implements IAnalyze.CurrentSignal
        Dim tSignal As TypeSignal
        SyncLock mcolSignals
            mcolSignals.TryGetValue(PeriodKey(nPeriodicity, nCompression), tSignal)
        End SyncLock
        Return tSignal.nSignalCurrent
    End Function

End Class
