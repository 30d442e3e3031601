' Stand-in for the data vendor's feed (an outside service that the program connects to): it serves
' each symbol's bars from a CSV file in the data folder and, while connected, the trades that are
' appended to the symbol's tick file.
'   <folder>/<SYMBOL>.csv    one bar a line: date,time,open,high,low,close,volume (a header line is
'                            skipped; the time is empty or 00:00 for daily bars)
'   <folder>/<SYMBOL>.ticks  one trade a line: date time,price,size
Imports System.Globalization
Imports System.IO
Imports System.Threading

Namespace DataFeed

    Public Class CDataFeed

        ''' <summary>
        ''' The trades of one symbol read in one pass over its tick file, in file order. Raised on the
        ''' thread that called Connect when it has a synchronization context (the program's window),
        ''' else on the feed's timer thread.
        ''' </summary>
        Public Event Trades(ByVal sSymbol As String, ByVal adTimes() As Date, ByVal afPrices() As Single, ByVal afSizes() As Single)

        Private ReadOnly msDataFolder As String
        Private ReadOnly mnPollMilliseconds As Integer
        Private ReadOnly mcolOffsets As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mcolHighPriority As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private moTimer As Timer
        Private moContext As SynchronizationContext
        Private mbPaused As Boolean
        Private mnPolling As Integer

        Public Sub New(ByVal sDataFolder As String, Optional ByVal nPollMilliseconds As Integer = 250)
            msDataFolder = sDataFolder
            mnPollMilliseconds = nPollMilliseconds
        End Sub

        Public ReadOnly Property DataFolder() As String
            Get
                Return msDataFolder
            End Get
        End Property

        Public ReadOnly Property Connected() As Boolean
            Get
                Return moTimer IsNot Nothing
            End Get
        End Property

        ''' <summary>While paused the tick files are not read; the trades wait in them until Paused is False.</summary>
        Public Property Paused() As Boolean
            Get
                Return mbPaused
            End Get
            Set(ByVal value As Boolean)
                mbPaused = value
            End Set
        End Property

        ''' <summary>
        ''' Starts reading the tick files of the subscribed symbols from their present end. False when
        ''' the data folder does not exist.
        ''' </summary>
        Public Function Connect() As Boolean
            If Connected Then Return True
            If Not Directory.Exists(msDataFolder) Then Return False
            SyncLock mcolOffsets
                For Each sSymbol As String In New List(Of String)(mcolOffsets.Keys)
                    mcolOffsets(sSymbol) = TickFileLength(sSymbol)
                Next
            End SyncLock
            moContext = SynchronizationContext.Current
            moTimer = New Timer(AddressOf Poll, Nothing, mnPollMilliseconds, mnPollMilliseconds)
            Return True
        End Function

        Public Sub Disconnect()
            Dim oTimer As Timer = moTimer
            moTimer = Nothing
            If oTimer IsNot Nothing Then oTimer.Dispose()
            moContext = Nothing
        End Sub

        ''' <summary>Follows the symbol's trades from now on (while connected).</summary>
        Public Sub Subscribe(ByVal sSymbol As String)
            SyncLock mcolOffsets
                If Not mcolOffsets.ContainsKey(sSymbol) Then mcolOffsets.Add(sSymbol, TickFileLength(sSymbol))
            End SyncLock
        End Sub

        Public Sub Unsubscribe(ByVal sSymbol As String)
            SyncLock mcolOffsets
                mcolOffsets.Remove(sSymbol)
                mcolHighPriority.Remove(sSymbol)
            End SyncLock
        End Sub

        ''' <summary>High-priority symbols have their tick files read first in each pass.</summary>
        Public Sub SetPriority(ByVal sSymbol As String, ByVal bHigh As Boolean)
            SyncLock mcolOffsets
                If bHigh Then mcolHighPriority.Add(sSymbol) Else mcolHighPriority.Remove(sSymbol)
            End SyncLock
        End Sub

        ''' <summary>True when the data folder holds the symbol's bars.</summary>
        Public Function HasSymbol(ByVal sSymbol As String) As Boolean
            Return FindFile(sSymbol & ".csv") IsNot Nothing
        End Function

        ''' <summary>
        ''' Reads the symbol's bars in date order. nMinutes gives their length: 0 for daily bars, else
        ''' the shortest step between two bars of one day. False when there is no file for the symbol.
        ''' </summary>
        Public Function LoadBars(ByVal sSymbol As String, ByRef adDate() As Date, ByRef afOpen() As Single, ByRef afHigh() As Single, _
                                 ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef nMinutes As Integer) As Boolean
            Dim sFile As String = FindFile(sSymbol & ".csv")
            Dim colBars As New SortedList(Of Date, Single())
            Dim asField() As String
            Dim dDate As Date

            If sFile Is Nothing Then Return False
            For Each sLine As String In File.ReadAllLines(sFile)
                asField = sLine.Split(","c)
                If asField.Length < 7 Then Continue For
                If Not Date.TryParse(asField(0).Trim() & " " & asField(1).Trim(), CultureInfo.InvariantCulture, DateTimeStyles.None, dDate) Then Continue For
                colBars(dDate) = New Single() {ParseSingle(asField(2)), ParseSingle(asField(3)), ParseSingle(asField(4)), ParseSingle(asField(5)), ParseSingle(asField(6))}
            Next

            ReDim adDate(colBars.Count - 1), afOpen(colBars.Count - 1), afHigh(colBars.Count - 1), afLow(colBars.Count - 1), afClose(colBars.Count - 1), afVolume(colBars.Count - 1)
            nMinutes = 0
            For i As Integer = 0 To colBars.Count - 1
                adDate(i) = colBars.Keys(i)
                afOpen(i) = colBars.Values(i)(0)
                afHigh(i) = colBars.Values(i)(1)
                afLow(i) = colBars.Values(i)(2)
                afClose(i) = colBars.Values(i)(3)
                afVolume(i) = colBars.Values(i)(4)
                If i > 0 AndAlso adDate(i).Date = adDate(i - 1).Date Then
                    Dim nStep As Integer = CInt((adDate(i) - adDate(i - 1)).TotalMinutes)
                    If nMinutes = 0 OrElse nStep < nMinutes Then nMinutes = nStep
                End If
            Next
            Return True
        End Function

        Private Shared Function ParseSingle(ByVal sValue As String) As Single
            Return Single.Parse(sValue.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The file of that name in the data folder, whatever the case of its letters; Nothing when there is none.</summary>
        Private Function FindFile(ByVal sName As String) As String
            If Not Directory.Exists(msDataFolder) Then Return Nothing
            For Each sFile As String In Directory.GetFiles(msDataFolder)
                If String.Equals(Path.GetFileName(sFile), sName, StringComparison.OrdinalIgnoreCase) Then Return sFile
            Next
            Return Nothing
        End Function

        Private Function TickFileLength(ByVal sSymbol As String) As Long
            Dim sFile As String = FindFile(sSymbol & ".ticks")
            If sFile Is Nothing Then Return 0
            Return New FileInfo(sFile).Length
        End Function

        ''' <summary>One pass: the complete lines appended to each subscribed symbol's tick file since the last pass.</summary>
        Private Sub Poll(ByVal oState As Object)
            Dim asSymbols As List(Of String)

            If mbPaused OrElse Interlocked.Exchange(mnPolling, 1) = 1 Then Exit Sub
            Try
                SyncLock mcolOffsets
                    asSymbols = New List(Of String)(mcolOffsets.Keys)
                    asSymbols.Sort(Function(s1, s2) -mcolHighPriority.Contains(s1).CompareTo(mcolHighPriority.Contains(s2)))
                End SyncLock
                For Each sSymbol As String In asSymbols
                    If Not Connected Then Exit For
                    ReadTrades(sSymbol)
                Next
            Finally
                Interlocked.Exchange(mnPolling, 0)
            End Try
        End Sub

        Private Sub ReadTrades(ByVal sSymbol As String)
            Dim sFile As String = FindFile(sSymbol & ".ticks")
            Dim nOffset As Long
            Dim abNew() As Byte
            Dim nEnd As Integer
            Dim colTimes As New List(Of Date), colPrices As New List(Of Single), colSizes As New List(Of Single)
            Dim asField() As String
            Dim dTime As Date

            If sFile Is Nothing Then Exit Sub
            SyncLock mcolOffsets
                If Not mcolOffsets.TryGetValue(sSymbol, nOffset) Then Exit Sub
            End SyncLock
            Using oStream As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                If oStream.Length <= nOffset Then Exit Sub
                oStream.Position = nOffset
                ReDim abNew(CInt(oStream.Length - nOffset) - 1)
                oStream.Read(abNew, 0, abNew.Length)
            End Using
            ' Only whole lines: a line still being written is read in a later pass.
            nEnd = Array.LastIndexOf(abNew, CByte(10))
            If nEnd < 0 Then Exit Sub
            For Each sLine As String In Text.Encoding.UTF8.GetString(abNew, 0, nEnd + 1).Split(ChrW(10))
                asField = sLine.Trim().Split(","c)
                If asField.Length < 3 OrElse Not Date.TryParse(asField(0).Trim(), CultureInfo.InvariantCulture, DateTimeStyles.None, dTime) Then Continue For
                colTimes.Add(dTime)
                colPrices.Add(ParseSingle(asField(1)))
                colSizes.Add(ParseSingle(asField(2)))
            Next
            SyncLock mcolOffsets
                If mcolOffsets.ContainsKey(sSymbol) Then mcolOffsets(sSymbol) = nOffset + nEnd + 1
            End SyncLock
            If colTimes.Count = 0 Then Exit Sub

            Dim oContext As SynchronizationContext = moContext
            If oContext Is Nothing Then
                RaiseEvent Trades(sSymbol, colTimes.ToArray(), colPrices.ToArray(), colSizes.ToArray())
            Else
                oContext.Send(Sub() RaiseEvent Trades(sSymbol, colTimes.ToArray(), colPrices.ToArray(), colSizes.ToArray()), Nothing)
            End If
        End Sub

    End Class

End Namespace
