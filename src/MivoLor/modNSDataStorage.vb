Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' The library's history store. A symbol's bars are kept in one binary file per symbol, in the
''' installed data (goDBCD) and in the downloaded updates (goDBUpdates), which override the
''' installed bars of the same date. The bars downloaded since the start are also kept in memory
''' (the cached quotes), with the time of each country's and type's last update.
''' </summary>
Public Module modNSDataStorage

    ''' <summary>The kind of record that a symbol's history holds, which fixes its size.</summary>
    Public Enum enuPriceType
        ''' <summary>A security's bar: open, high, low, close (fPrice), volume and open interest.</summary>
        enuPrices
        ''' <summary>An optionable's modeled data: the interest rate and the IV parameters of calls and puts.</summary>
        enuOptionableStats
        ''' <summary>The same with the volume and open-interest sums of each side.</summary>
        enuOptionableStatsV2
    End Enum

    Public Structure TypeQuote
        Public fOpen As Single
        Public fHigh As Single
        Public fLow As Single
        Public fPrice As Single
        Public fVolume As Single
        Public fOpenInt As Single
        Public fIR As Single
        Public tIVCalls As TypeIVParams
        Public tIVPuts As TypeIVParams
    End Structure

    ''' <summary>One bar of a symbol's history; bars sort by date.</summary>
    Public Structure TypeBar
        Implements IComparable

        Public dDate As Date
        Public tQuote As TypeQuote

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return dDate.CompareTo(DirectCast(obj, TypeBar).dDate)
        End Function

        Public Sub ToBinary(ByVal oBin As IO.BinaryWriter, ByVal nPriceType As enuPriceType)
            oBin.Write(dDate.Ticks)
            If nPriceType = enuPriceType.enuPrices Then
                oBin.Write(tQuote.fOpen)
                oBin.Write(tQuote.fHigh)
                oBin.Write(tQuote.fLow)
                oBin.Write(tQuote.fPrice)
                oBin.Write(tQuote.fVolume)
                oBin.Write(tQuote.fOpenInt)
            Else
                oBin.Write(tQuote.fIR)
                tQuote.tIVCalls.ToBinary(oBin, nPriceType)
                tQuote.tIVPuts.ToBinary(oBin, nPriceType)
            End If
        End Sub

        Public Sub FromBinary(ByVal oBin As IO.BinaryReader, ByVal nPriceType As enuPriceType)
            dDate = New Date(oBin.ReadInt64)
            If nPriceType = enuPriceType.enuPrices Then
                tQuote.fOpen = oBin.ReadSingle
                tQuote.fHigh = oBin.ReadSingle
                tQuote.fLow = oBin.ReadSingle
                tQuote.fPrice = oBin.ReadSingle
                tQuote.fVolume = oBin.ReadSingle
                tQuote.fOpenInt = oBin.ReadSingle
            Else
                tQuote.fIR = oBin.ReadSingle
                tQuote.tIVCalls.FromBinary(oBin, nPriceType)
                tQuote.tIVPuts.FromBinary(oBin, nPriceType)
            End If
        End Sub

        Public Shared Function Size(ByVal nPriceType As enuPriceType) As Integer
            If nPriceType = enuPriceType.enuPrices Then Return 8 + 6 * 4
            Return 8 + 4 + 2 * TypeIVParams.Size(nPriceType)
        End Function
    End Structure

    ''' <summary>The records of a symbol type's history: modeled option data for the optionable types, bars for the others.</summary>
    Friend Function PriceTypeOf(ByVal nType As enuSymbolType) As enuPriceType
        Select Case nType
            Case enuSymbolType.enuImplVol
                Return enuPriceType.enuOptionableStatsV2
            Case enuSymbolType.enuOptionsModeled
                Return enuPriceType.enuOptionableStats
            Case Else
                Return enuPriceType.enuPrices
        End Select
    End Function

    Private ReadOnly mcolCachedQuotes As New Dictionary(Of String, SortedList(Of Date, TypeBar))
    Private ReadOnly mcolQuotesUpdated As New Dictionary(Of String, Date)

    Friend Function QuotesKey(ByVal sCountry As String, ByVal nType As enuSymbolType) As String
        Return sCountry & "|" & CInt(nType).ToString
    End Function

    ''' <summary>
    ''' The symbol's bars up to dEndDate (the last nMaxBars of them), by date: the installed
    ''' history, the downloaded updates over it and the cached quotes over both. False when there
    ''' is none.
    ''' </summary>
    Friend Function LoadHistory(ByVal tSymbol As TypeSymbol, ByVal dEndDate As Date, ByVal nMaxBars As Integer, ByRef atBars() As TypeBar, ByRef nNumBars As Integer) As Boolean
        Dim colBars As New SortedList(Of Date, TypeBar)
        For Each oDB As CFileDatabase In New CFileDatabase() {goDBCD, goDBUpdates}
            If oDB IsNot Nothing Then MergeBars(colBars, oDB.ReadHistory(tSymbol))
        Next
        SyncLock mcolCachedQuotes
            Dim colCached As SortedList(Of Date, TypeBar) = Nothing
            If mcolCachedQuotes.TryGetValue(tSymbol.Key, colCached) Then MergeBars(colBars, colCached.Values)
        End SyncLock
        Return TakeBars(colBars.Values, dEndDate, nMaxBars, atBars, nNumBars)
    End Function

    ''' <summary>The bars downloaded for the symbol since the start (up to dEndDate, the last nMaxBars); False when there is none.</summary>
    Friend Function LoadCachedHistory(ByVal tSymbol As TypeSymbol, ByVal dEndDate As Date, ByVal nMaxBars As Integer, ByRef atBars() As TypeBar, ByRef nNumBars As Integer) As Boolean
        Dim colCached As SortedList(Of Date, TypeBar) = Nothing
        SyncLock mcolCachedQuotes
            If Not mcolCachedQuotes.TryGetValue(tSymbol.Key, colCached) Then Return False
            Return TakeBars(New List(Of TypeBar)(colCached.Values), dEndDate, nMaxBars, atBars, nNumBars)
        End SyncLock
    End Function

    ''' <summary>
    ''' The first history of a symbol, written to the downloaded updates. With bRequirePrice a bar
    ''' without a price (fPrice 0) is left out.
    ''' </summary>
    Friend Sub SaveNewHistory(ByVal tSymbol As TypeSymbol, ByVal atBars() As TypeBar, ByVal nNumBars As Integer, ByVal bRequirePrice As Boolean)
        goDBUpdates.WriteHistory(tSymbol, FilterBars(atBars, nNumBars, bRequirePrice))
    End Sub

    ''' <summary>Keeps the downloaded bars in memory and stamps the update time of the symbol's country and type.</summary>
    Friend Sub UpdateCachedQuotes(ByVal tSymbol As TypeSymbol, ByVal atBars() As TypeBar, ByVal nNumBars As Integer)
        SyncLock mcolCachedQuotes
            Dim colCached As SortedList(Of Date, TypeBar) = Nothing
            If Not mcolCachedQuotes.TryGetValue(tSymbol.Key, colCached) Then
                colCached = New SortedList(Of Date, TypeBar)
                mcolCachedQuotes.Add(tSymbol.Key, colCached)
            End If
            For i As Integer = 0 To nNumBars - 1
                colCached(atBars(i).dDate) = atBars(i)
            Next
            mcolQuotesUpdated(QuotesKey(tSymbol.sCountry, tSymbol.nType)) = Now
        End SyncLock
    End Sub

    ''' <summary>
    ''' Bars that replace (or, with bDeleted, remove) bars of the same dates: the cached quotes of
    ''' those dates follow them.
    ''' </summary>
    Friend Sub UpdateCachedCorrections(ByVal tSymbol As TypeSymbol, ByVal bDeleted As Boolean, ByVal atBars() As TypeBar, ByVal nNumBars As Integer)
        SyncLock mcolCachedQuotes
            Dim colCached As SortedList(Of Date, TypeBar) = Nothing
            If Not mcolCachedQuotes.TryGetValue(tSymbol.Key, colCached) Then Exit Sub
            For i As Integer = 0 To nNumBars - 1
                If Not colCached.ContainsKey(atBars(i).dDate) Then Continue For
                If bDeleted Then colCached.Remove(atBars(i).dDate) Else colCached(atBars(i).dDate) = atBars(i)
            Next
        End SyncLock
    End Sub

    ''' <summary>When quotes of the country and type were last downloaded; Nothing when not since the start.</summary>
    Friend Function CachedQuotesUpdated(ByVal sCountry As String, ByVal nType As enuSymbolType) As Date
        Dim dUpdated As Date
        SyncLock mcolCachedQuotes
            mcolQuotesUpdated.TryGetValue(QuotesKey(sCountry, nType), dUpdated)
        End SyncLock
        Return dUpdated
    End Function

    Friend Sub MergeBars(ByVal colBars As SortedList(Of Date, TypeBar), ByVal colNew As IEnumerable(Of TypeBar))
        For Each tBar As TypeBar In colNew
            colBars(tBar.dDate) = tBar
        Next
    End Sub

    Friend Function FilterBars(ByVal atBars() As TypeBar, ByVal nNumBars As Integer, ByVal bRequirePrice As Boolean) As List(Of TypeBar)
        Dim colBars As New List(Of TypeBar)
        For i As Integer = 0 To nNumBars - 1
            If Not bRequirePrice OrElse atBars(i).tQuote.fPrice <> 0 Then colBars.Add(atBars(i))
        Next
        Return colBars
    End Function

    Private Function TakeBars(ByVal colBars As IList(Of TypeBar), ByVal dEndDate As Date, ByVal nMaxBars As Integer, ByRef atBars() As TypeBar, ByRef nNumBars As Integer) As Boolean
        Dim nEnd As Integer = colBars.Count
        While nEnd > 0 AndAlso colBars(nEnd - 1).dDate > dEndDate
            nEnd -= 1
        End While
        Dim nStart As Integer = Math.Max(0, nEnd - nMaxBars)
        nNumBars = nEnd - nStart
        ReDim atBars(nNumBars - 1)
        For i As Integer = 0 To nNumBars - 1
            atBars(i) = colBars(nStart + i)
        Next
        Return nNumBars > 0
    End Function

End Module
