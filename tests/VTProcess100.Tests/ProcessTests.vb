Imports System.IO
Imports System.Threading
Imports DravoNo
Imports Xunit

''' <summary>The data manager, data server and analysis manager over the feed's files, as the program's start joins them.</summary>
Public Class ProcessTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own folder, feed files and
    ''' server.
    ''' </summary>
    Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "ProcessTests" & Guid.NewGuid.ToString("N"))
    Private ReadOnly moServer As CDataServer
    Private ReadOnly moSymbols As New CSymbolMgr
    Private ReadOnly moManager As CDPMgr

    Public Sub New()
        Directory.CreateDirectory(msFolder)
        ' Errors from the data layer are logged into the test's own folder.
        modOTError.InitError(msFolder, "Process.log")
        ' Ten trading days from Monday 1 January 2024, closing 100, 101 … 109.
        Dim colLines As New List(Of String) From {"Date,Time,Open,High,Low,Close,Volume"}
        Dim dDay As Date = #1/1/2024#
        For i As Integer = 0 To 9
            ' Each row holds the date, an empty time, then open 100+i, high 101+i, low 99+i, close
            ' 100+i and volume 1000. For i = 9 that gives 109, 110, 108, 109.
            colLines.Add(String.Format("{0:yyyy-MM-dd},,{1},{2},{3},{4},1000", dDay, 100 + i, 101 + i, 99 + i, 100 + i))
            ' After a Friday the date jumps three days, so the ten rows fill two Monday-to-Friday
            ' weeks.
            dDay = dDay.AddDays(If(dDay.DayOfWeek = DayOfWeek.Friday, 3, 1))
        Next
        File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), colLines)
        ' The ticks file starts empty; trades are appended to it while the server is connected.
        File.WriteAllText(Path.Combine(msFolder, "IBM.ticks"), "")
        moServer = New CDataServer(msFolder)
        ' The manager serves bars from the server and records each symbol it opens in moSymbols.
        moManager = New CDPMgr(moServer, moSymbols)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is disconnected before the folder is deleted recursively, so it is no longer
        ' reading the ticks file when the file goes.
        moServer.Disconnect()
        Directory.Delete(msFolder, True)
    End Sub

    Private Sub AppendTicks(ByVal ParamArray asTicks() As String)
        ' Tick lines have the form "timestamp,price,volume". Every line, the last one included,
        ' ends with a line feed.
        File.AppendAllText(Path.Combine(msFolder, "IBM.ticks"), String.Join(vbLf, asTicks) & vbLf)
    End Sub

    ''' <summary>
    ''' Polls up to 100 times at 50 ms intervals, about five seconds in all, then makes one final
    ''' check. This gives the server's background reading time to deliver.
    ''' </summary>
    Private Shared Function WaitFor(ByVal fnDone As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 100
            If fnDone() Then Return True
            Thread.Sleep(50)
        Next
        Return fnDone()
    End Function

    <Fact>
    Public Sub GetDPGivesTheFileBarsAndCombinesThemIntoWeeks()
        Dim oDaily As CNSDPBase = moManager.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        Assert.Equal(10, oDaily.NumRec)
        Assert.Equal(#1/12/2024#, oDaily.Date(9))
        Assert.Equal(109.0F, oDaily.Close(9))
        ' Opening the symbol registers it once in the symbol manager.
        Assert.Equal(1, moSymbols.Count)

        Dim oWeekly As CNSDPBase = moManager.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodWeekly, 1)
        ' The ten days fold into two weeks. Week 2 opens at 105 (i = 5). Week 1's high is the
        ' largest of 101 to 105, and week 2's is 110. Each week's volume is 5 × 1000.
        Assert.Equal(2, oWeekly.NumRec)
        Assert.Equal(enuPeriodicity.enuPeriodWeekly, oWeekly.Period.Periodicity)
        Assert.Equal({100.0F, 105.0F}, {oWeekly.Open(0), oWeekly.Open(1)})
        Assert.Equal({105.0F, 110.0F}, {oWeekly.High(0), oWeekly.High(1)})
        Assert.Equal(5000.0F, oWeekly.Volume(1))
        ' a finer period than the file's bars is not served
        Assert.Null(moManager.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodMinutes, 5))

        ' Freeing the symbol removes its registration and drops the server's data for it.
        moManager.FreeDataObject("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)
        Assert.Equal(0, moSymbols.Count)
        Assert.False(moServer.ContainsData("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
    End Sub

    <Fact>
    Public Sub ATradeAppendedWhileConnectedReachesNotifyTradesAndUpdatesTheQuoteAndTheBar()
        Dim oTicks As New CTicksSink
        Dim oDaily As CNSDPBase = moManager.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        ' The sink is registered for trades on this symbol before the server connects.
        moManager.NotifyTicks("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, oTicks)
        ' The server reports end-of-day mode until Connect succeeds.
        Assert.True(moServer.EOD)
        Assert.True(moServer.Connect())
        Assert.False(moServer.EOD)

        AppendTicks("2024-01-12 15:00:00,112.5,300")
        Assert.True(WaitFor(Function() oTicks.mafPrices.Count = 1))

        Assert.Equal(112.5F, oTicks.mafPrices(0))
        ' The symbol's real-time last field takes the traded price.
        Assert.Equal(112.5, moManager.GetDataObject("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock).GetRTFieldDouble(enuField.enuFieldLast))
        ' The trade falls on the last bar's day, so it updates bar 9 instead of adding a bar. The
        ' high rises from 110 to 112.5 and the volume from 1000 to 1300.
        Assert.Equal(10, oDaily.NumRec)
        Assert.Equal(112.5F, oDaily.High(9))
        Assert.Equal(1300.0F, oDaily.Volume(9))
    End Sub

    <Fact>
    Public Sub DisconnectStopsTheTrades()
        Dim oTicks As New CTicksSink
        moManager.NotifyTicks("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, oTicks)
        moServer.Connect()
        AppendTicks("2024-01-12 15:00:00,110,100")
        Assert.True(WaitFor(Function() oTicks.mafPrices.Count = 1))

        moServer.Disconnect()
        AppendTicks("2024-01-12 15:01:00,111,100")
        ' Waits one second, well past the polling interval, to give a disconnected server time to
        ' deliver if it still did.
        Thread.Sleep(1000)
        Assert.Equal(1, oTicks.mafPrices.Count)
        ' Disconnecting returns the server to end-of-day mode.
        Assert.True(moServer.EOD)
    End Sub

    <Fact>
    Public Sub ABarThatCompletesAGapReachesNotifyPatternAndTheVotesGiveTheSignal()
        ' The plottable factory resolves a ProgId the same way PlugInTests.CreatePlottable does.
        DravoNo.modMain.gdelCreatePlottable = Function(sProgId) CType(Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf("."c)), sProgId).Unwrap(), CPlottableBase)
        Dim oAnalyzer As New CAnalyzeServer(moServer, New VTPatternEngine100.CPatternManager)
        Dim oListener As New CAnalyzeSink
        Dim oVotes As New CVotes
        ' Registers the listener before any bars arrive, so the pattern and vote notifications
        ' reach it.
        oAnalyzer.Notify(oListener)
        ' one vote long on the bar that the gap makes (record 10)
        oVotes.AddVote(10, 1)
        ' A long vote on record 10 is attached to IBM's daily bars under the strategy name
        ' "Votes".
        oAnalyzer.GetReference("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, Nothing).AddVoteLine("Votes", enuPeriodicity.enuPeriodDaily, 1, oVotes)
        ' Loads IBM's daily bars so that the incoming ticks build on the ten file bars.
        moManager.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        moServer.Connect()

        ' Monday's bar trades wholly above Friday's high of 110; Tuesday's first trade completes it.
        AppendTicks("2024-01-15 09:30:00,112,100", "2024-01-15 16:00:00,113,100", "2024-01-16 09:30:00,113,100")
        ' Waits until NotifyPattern has stored an array in the listener.
        Assert.True(WaitFor(Function() oListener.matPatterns IsNot Nothing))

        Assert.Equal("Gap Up", oListener.matPatterns(0).sPattern)
        Assert.Equal(#1/15/2024#, oListener.matPatterns(0).dDate)
        ' The vote on the new bar arrives through NotifyVote as a long signal.
        Assert.Equal(enuSignals.enuSignalsLong, oListener.mnSignal)
        Dim nSignal, nPrevious, nBars, nUnmasked, nPreviousUnmasked As Integer
        Dim nAdv, nPrevAdv As Short
        Dim sStrategy As String = Nothing
        Dim nEnum, nPrevEnum As enuSignals
        oAnalyzer.GetReference("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, Nothing).GetSignalInfo(enuPeriodicity.enuPeriodDaily, 1, False, _
            nSignal, nAdv, nBars, nPrevious, nPrevAdv, nUnmasked, nPreviousUnmasked, sStrategy, nEnum, nPrevEnum)
        Assert.Equal(enuSignals.enuSignalsLong, nEnum)
        Assert.Equal(enuSignals.enuSignalsNone, nPrevEnum)
        ' The long signal has held for one bar, after no earlier signal, and it is reported under
        ' the vote line's name.
        Assert.Equal(1, nBars)
        Assert.Equal("Votes", sStrategy)
    End Sub

    ''' <summary>
    ''' A vote line with no behaviour of its own; votes are added to it through AddVote.
    ''' </summary>
    Private Class CVotes
        Inherits CVoteLineBase
    End Class

    ''' <summary>
    ''' Collects the prices of every trade notification, ignoring single ticks.
    ''' </summary>
    Private Class CTicksSink
        Implements IOTDataNotifyTicks
        Friend ReadOnly mafPrices As New List(Of Single)

        Public ReadOnly Property Name As String Implements IOTDataNotifyTicks.Name
            Get
                Return "Test"
            End Get
        End Property

        ''' <summary>
        ''' Single ticks are ignored; only trade batches are recorded.
        ''' </summary>
        Public Sub NotifyTick(oRTData As IOTRTData, bTrade As Boolean, bLastTick As Boolean) Implements IOTDataNotifyTicks.NotifyTick
        End Sub

        Public Sub NotifyTrades(oRTData As IOTRTData, ByRef afTicks() As Single, ByRef adTimes() As Date) Implements IOTDataNotifyTicks.NotifyTrades
            ' Appends under a lock on the list, since notifications may arrive from the server's
            ' thread.
            SyncLock mafPrices
                mafPrices.AddRange(afTicks)
            End SyncLock
        End Sub
    End Class

    ''' <summary>
    ''' Keeps the last pattern array and the last current signal from the analysis server. Throttle
    ''' notices are ignored.
    ''' </summary>
    Private Class CAnalyzeSink
        Implements INSAnalyzeNotify
        Friend matPatterns() As TypePatternInfo
        Friend mnSignal As enuSignals

        Public ReadOnly Property Name As String Implements INSAnalyzeNotify.Name
            Get
                Return "Test"
            End Get
        End Property

        Public Sub NotifyVote(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, sProfile As String, sStrategy As String, nCurrentSignal As Integer, nCurrentAdv As Short, nPreviousSignal As Integer, nPreviousAdv As Short, nCurrentSignalOP As Integer, nPreviousSignalOP As Integer, nCurrentSignalEnum As enuSignals, nPrevSignalEnum As enuSignals) Implements INSAnalyzeNotify.NotifyVote
            ' Only the current signal is kept; the previous signal and the other values are
            ' dropped.
            mnSignal = nCurrentSignalEnum
        End Sub

        Public Sub NotifyPattern(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, sProfile As String, ByRef tPatternInfo() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern
            ' Keeps the caller's array itself; the test only checks that it is set and reads its
            ' first entry.
            matPatterns = tPatternInfo
        End Sub

        Public Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle
        End Sub
    End Class

End Class
