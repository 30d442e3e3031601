''' <summary>
''' A price series of one symbol (symbol, country, exchange, type) in one periodicity and compression:
''' per record its date, open, high, low, close and volume, readable by record or as whole arrays
''' (ArrDate, ArrOpen …). Records are in date order. The data source fills it with SetBars.
''' A record's TBO ("time bar offset") numbers the periods from 1 January 1900 in the series'
''' periodicity and compression: trading days (Monday to Friday), weeks, months, quarters, years or
''' minutes; for periodicities that are not time based (ticks, range, renko …) it is the record number.
''' </summary>
Public MustInherit Class CNSDPBase
    Implements IOTDP

    ''' <summary>The periods used by ATR(nRec).</summary>
    Public Const ATR_PERIODS As Integer = 14

    Private Shared ReadOnly mdTBOBase As Date = #1/1/1900#   ' a Monday

    Private msSymbol As String = String.Empty
    Private msCountry As String = String.Empty
    Private msExchange As String = String.Empty
    Private mnSymbolType As enuSymbolType = enuSymbolType.enuSymbolTypeStock
    Private mnPeriodicity As enuPeriodicity = enuPeriodicity.enuPeriodDaily
    Private mnCompression As Short = 1
    Private mdTickSize As Double = 0.01
    Private madDate() As Date = New Date() {}
    Private mafOpen() As Single = New Single() {}
    Private mafHigh() As Single = New Single() {}
    Private mafLow() As Single = New Single() {}
    Private mafClose() As Single = New Single() {}
    Private mafVolume() As Single = New Single() {}
    Private moOptionData As IOptionable
    Private moProfitData As IProfitData
    Private moPeriod As IPeriod
    Private moTradePeriodPC As INSTradePeriodPC
    Private moSymbolObject As INSSymbol
    Private moPairDP1 As CNSDPBase
    Private moPairDP2 As CNSDPBase

    ''' <summary>Replaces the series' bars; all arrays hold one entry per record, in date order.</summary>
    Public Overridable Sub SetBars(ByVal adDate() As Date, ByVal afOpen() As Single, ByVal afHigh() As Single, _
                                   ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single)
        madDate = CType(adDate.Clone(), Date())
        mafOpen = CType(afOpen.Clone(), Single())
        mafHigh = CType(afHigh.Clone(), Single())
        mafLow = CType(afLow.Clone(), Single())
        mafClose = CType(afClose.Clone(), Single())
        mafVolume = CType(afVolume.Clone(), Single())
    End Sub

    Public Overridable Property Symbol() As String
        Get
            Return msSymbol
        End Get
        Set(ByVal value As String)
            msSymbol = value
        End Set
    End Property

    Public Overridable Property Country() As String
        Get
            Return msCountry
        End Get
        Set(ByVal value As String)
            msCountry = value
        End Set
    End Property

    Public Overridable Property Exchange() As String
        Get
            Return msExchange
        End Get
        Set(ByVal value As String)
            msExchange = value
        End Set
    End Property

    Public Overridable Property SymbolType() As enuSymbolType
        Get
            Return mnSymbolType
        End Get
        Set(ByVal value As enuSymbolType)
            mnSymbolType = value
        End Set
    End Property

    Public Overridable Property Periodicity() As enuPeriodicity Implements IOTDP.Periodicity
        Get
            Return mnPeriodicity
        End Get
        Set(ByVal value As enuPeriodicity)
            mnPeriodicity = value
        End Set
    End Property

    Public Overridable Property Compression() As Short Implements IOTDP.Compression
        Get
            Return mnCompression
        End Get
        Set(ByVal value As Short)
            mnCompression = value
        End Set
    End Property

    ''' <summary>The smallest price step of the symbol.</summary>
    Public Overridable Property TickSize() As Double
        Get
            Return mdTickSize
        End Get
        Set(ByVal value As Double)
            mdTickSize = value
        End Set
    End Property

    Public ReadOnly Property NumRec() As Integer Implements IOTDP.NumRec
        Get
            Return madDate.Length
        End Get
    End Property

    Public ReadOnly Property [Date](ByVal nRec As Integer) As Date Implements IOTDP.Date
        Get
            Return madDate(nRec)
        End Get
    End Property

    Public ReadOnly Property Open(ByVal nRec As Integer) As Single
        Get
            Return mafOpen(nRec)
        End Get
    End Property

    Public ReadOnly Property High(ByVal nRec As Integer) As Single
        Get
            Return mafHigh(nRec)
        End Get
    End Property

    Public ReadOnly Property Low(ByVal nRec As Integer) As Single
        Get
            Return mafLow(nRec)
        End Get
    End Property

    Public ReadOnly Property Close(ByVal nRec As Integer) As Single
        Get
            Return mafClose(nRec)
        End Get
    End Property

    Public ReadOnly Property Volume(ByVal nRec As Integer) As Single
        Get
            Return mafVolume(nRec)
        End Get
    End Property

    Public ReadOnly Property ArrDate() As Date()
        Get
            Return madDate
        End Get
    End Property

    Public ReadOnly Property ArrOpen() As Single()
        Get
            Return mafOpen
        End Get
    End Property

    Public ReadOnly Property ArrHigh() As Single()
        Get
            Return mafHigh
        End Get
    End Property

    Public ReadOnly Property ArrLow() As Single()
        Get
            Return mafLow
        End Get
    End Property

    Public ReadOnly Property ArrClose() As Single()
        Get
            Return mafClose
        End Get
    End Property

    Public ReadOnly Property ArrVolume() As Single()
        Get
            Return mafVolume
        End Get
    End Property

    Public ReadOnly Property TBO(ByVal nRec As Integer) As Integer
        Get
            If Not IsTimeBased(mnPeriodicity) Then Return nRec
            Return ConvertDateToTBO(madDate(nRec), mnPeriodicity, mnCompression)
        End Get
    End Property

    ''' <summary>
    ''' The last record dated at or before dDate; -1 when dDate is before the first record.
    ''' </summary>
    Public Function FindRecordByDate(ByVal dDate As Date) As Integer Implements IOTDP.FindRecordByDate
        Return LastRecordAtOrBefore(Function(nRec) madDate(nRec) <= dDate)
    End Function

    ''' <summary>
    ''' The last record whose TBO is at or before nTBO; -1 when nTBO is before the first record.
    ''' </summary>
    Public Function FindRecordByTBO(ByVal nTBO As Integer) As Integer
        Return LastRecordAtOrBefore(Function(nRec) TBO(nRec) <= nTBO)
    End Function

    ''' <summary>
    ''' Binary search for the last record that fnAtOrBefore holds for; it must hold for a leading run
    ''' of the records and for none after (true of any key that grows with the date). -1 when it
    ''' holds for none.
    ''' </summary>
    Private Function LastRecordAtOrBefore(ByVal fnAtOrBefore As Func(Of Integer, Boolean)) As Integer
        Dim nLow As Integer = 0
        Dim nHigh As Integer = madDate.Length - 1
        Dim nMid As Integer
        Dim nFound As Integer = -1

        Do While nLow <= nHigh
            nMid = (nLow + nHigh) \ 2
            If fnAtOrBefore(nMid) Then
                nFound = nMid
                nLow = nMid + 1
            Else
                nHigh = nMid - 1
            End If
        Loop
        Return nFound
    End Function

    Private Shared Function IsTimeBased(ByVal nPeriodicity As enuPeriodicity) As Boolean
        Select Case nPeriodicity
            Case enuPeriodicity.enuPeriodMinutes, enuPeriodicity.enuPeriodDaily, enuPeriodicity.enuPeriodWeekly, _
                 enuPeriodicity.enuPeriodMonthly, enuPeriodicity.enuPeriodQuarterly, enuPeriodicity.enuPeriodYearly
                Return True
        End Select
        Return False
    End Function

    ''' <summary>The number of the period dDate falls in (see the class summary).</summary>
    Public Function ConvertDateToTBO(ByVal dDate As Date, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer Implements IOTDP.ConvertDateToTBO
        Dim nDays As Integer = CInt((dDate.Date - mdTBOBase).TotalDays)
        Dim nMonths As Integer = (dDate.Year - mdTBOBase.Year) * 12 + dDate.Month - mdTBOBase.Month
        If nCompression < 1 Then nCompression = 1

        Select Case nPeriodicity
            Case enuPeriodicity.enuPeriodMinutes
                Return CInt(Math.Floor((dDate - mdTBOBase).TotalMinutes / nCompression))
            Case enuPeriodicity.enuPeriodDaily
                Return ((nDays \ 7) * 5 + Math.Min(nDays Mod 7, 5)) \ nCompression
            Case enuPeriodicity.enuPeriodWeekly
                Return (nDays \ 7) \ nCompression
            Case enuPeriodicity.enuPeriodMonthly
                Return nMonths \ nCompression
            Case enuPeriodicity.enuPeriodQuarterly
                Return (nMonths \ 3) \ nCompression
            Case enuPeriodicity.enuPeriodYearly
                Return (dDate.Year - mdTBOBase.Year) \ nCompression
            Case Else
                Return FindRecordByDate(dDate)
        End Select
    End Function

    ''' <summary>The first date of period nTBO.</summary>
    Public Function ConvertTBOToDate(ByVal nTBO As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date Implements IOTDP.ConvertTBOToDate
        Dim nDays As Integer
        If nCompression < 1 Then nCompression = 1

        Select Case nPeriodicity
            Case enuPeriodicity.enuPeriodMinutes
                Return mdTBOBase.AddMinutes(CDbl(nTBO) * nCompression)
            Case enuPeriodicity.enuPeriodDaily
                nDays = nTBO * nCompression
                Return mdTBOBase.AddDays((nDays \ 5) * 7 + nDays Mod 5)
            Case enuPeriodicity.enuPeriodWeekly
                Return mdTBOBase.AddDays(CDbl(nTBO) * nCompression * 7)
            Case enuPeriodicity.enuPeriodMonthly
                Return mdTBOBase.AddMonths(nTBO * nCompression)
            Case enuPeriodicity.enuPeriodQuarterly
                Return mdTBOBase.AddMonths(nTBO * nCompression * 3)
            Case enuPeriodicity.enuPeriodYearly
                Return mdTBOBase.AddYears(nTBO * nCompression)
            Case Else
                If nTBO >= 0 AndAlso nTBO < madDate.Length Then Return madDate(nTBO)
                Return Date.MinValue
        End Select
    End Function

    ''' <summary>The true range of record nRec: its high-low range stretched to the prior close.</summary>
    Private Function TrueRange(ByVal nRec As Integer) As Single
        If nRec = 0 Then Return mafHigh(0) - mafLow(0)
        Return Math.Max(mafHigh(nRec), mafClose(nRec - 1)) - Math.Min(mafLow(nRec), mafClose(nRec - 1))
    End Function

    ''' <summary>The average true range of the nPeriods records ending at nRec (fewer at the start).</summary>
    Public Function ATREx(ByVal nRec As Integer, ByVal nPeriods As Integer) As Single
        Dim fSum As Single
        Dim nCount As Integer
        Dim i As Integer

        If nRec < 0 OrElse nRec >= madDate.Length OrElse nPeriods < 1 Then Return 0
        For i = Math.Max(0, nRec - nPeriods + 1) To nRec
            fSum += TrueRange(i)
            nCount += 1
        Next i
        Return fSum / nCount
    End Function

    Public Function ATR(ByVal nRec As Integer) As Single
        Return ATREx(nRec, ATR_PERIODS)
    End Function

    ''' <summary>
    ''' Another symbol's series in the given periodicity and compression, from the data source that
    ''' fills this series (a derived class). This base has none, so it gives Nothing.
    ''' </summary>
    Public Overridable Function GetDPExEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bKeepReference As Boolean) As COTDPBase
        Return Nothing
    End Function

    ''' <summary>
    ''' The series in another periodicity and compression: this one when they are the same; made from
    ''' this one's bars when the other is coarser (minutes into days, days into weeks …); otherwise Nothing.
    ''' </summary>
    Public Overridable Function GetDP(ByVal nConfirmation As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
        Dim oDP As CNSDPBase
        Dim nKey As Integer
        Dim nPrevKey As Integer
        Dim nNum As Integer = -1
        Dim i As Integer

        If nPeriodicity = mnPeriodicity AndAlso nCompression = mnCompression Then Return Me
        If Not IsTimeBased(nPeriodicity) OrElse Not IsTimeBased(mnPeriodicity) OrElse nPeriodicity < mnPeriodicity Then Return Nothing
        If nPeriodicity = mnPeriodicity AndAlso (nCompression < mnCompression OrElse nCompression Mod mnCompression <> 0) Then Return Nothing

        Dim adDate(madDate.Length - 1) As Date
        Dim afOpen(madDate.Length - 1) As Single, afHigh(madDate.Length - 1) As Single, afLow(madDate.Length - 1) As Single
        Dim afClose(madDate.Length - 1) As Single, afVolume(madDate.Length - 1) As Single

        For i = 0 To madDate.Length - 1
            nKey = ConvertDateToTBO(madDate(i), nPeriodicity, nCompression)
            If i = 0 OrElse nKey <> nPrevKey Then
                nNum += 1
                afOpen(nNum) = mafOpen(i)
                afHigh(nNum) = mafHigh(i)
                afLow(nNum) = mafLow(i)
                afVolume(nNum) = 0
            Else
                afHigh(nNum) = Math.Max(afHigh(nNum), mafHigh(i))
                afLow(nNum) = Math.Min(afLow(nNum), mafLow(i))
            End If
            adDate(nNum) = If(nPeriodicity = enuPeriodicity.enuPeriodMinutes, madDate(i), madDate(i).Date)
            afClose(nNum) = mafClose(i)
            afVolume(nNum) += mafVolume(i)
            nPrevKey = nKey
        Next i
        ReDim Preserve adDate(nNum)
        ReDim Preserve afOpen(nNum)
        ReDim Preserve afHigh(nNum)
        ReDim Preserve afLow(nNum)
        ReDim Preserve afClose(nNum)
        ReDim Preserve afVolume(nNum)

        ' The arrays were made here for the new series alone, so it takes them without SetBars' copy.
        oDP = CType(Me.MemberwiseClone(), CNSDPBase)
        oDP.mnPeriodicity = nPeriodicity
        oDP.mnCompression = nCompression
        ' The copy's period is the new one, as the program's data server describes it.
        oDP.moPeriod = If(goIDataServer Is Nothing, Nothing, goIDataServer(nPeriodicity, nCompression))
        oDP.madDate = adDate
        oDP.mafOpen = afOpen
        oDP.mafHigh = afHigh
        oDP.mafLow = afLow
        oDP.mafClose = afClose
        oDP.mafVolume = afVolume
        Return oDP
    End Function

    ''' <summary>The symbol's option chain, when the symbol has options.</summary>
    Public Overridable Property OptionData() As IOptionable
        Get
            Return moOptionData
        End Get
        Set(ByVal value As IOptionable)
            moOptionData = value
        End Set
    End Property

    Public Overridable ReadOnly Property SupportsOptions() As Boolean
        Get
            Return moOptionData IsNot Nothing
        End Get
    End Property

    Public Overridable Property ProfitData() As IProfitData
        Get
            Return moProfitData
        End Get
        Set(ByVal value As IProfitData)
            moProfitData = value
        End Set
    End Property

    Public Overridable Property Period() As IPeriod
        Get
            Return moPeriod
        End Get
        Set(ByVal value As IPeriod)
            moPeriod = value
        End Set
    End Property

    ''' <summary>The trading sessions the series' bars follow.</summary>
    Public Overridable Property TradePeriodPC() As INSTradePeriodPC Implements IOTDP.TradePeriodPC
        Get
            Return moTradePeriodPC
        End Get
        Set(ByVal value As INSTradePeriodPC)
            moTradePeriodPC = value
        End Set
    End Property

    Public Overridable ReadOnly Property TradePeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC
        Get
            Return moTradePeriodPC
        End Get
    End Property

    Public Overridable Property SymbolObject() As INSSymbol
        Get
            Return moSymbolObject
        End Get
        Set(ByVal value As INSSymbol)
            moSymbolObject = value
        End Set
    End Property

    Public Function GetSymbolObject() As INSSymbol Implements IOTDP.GetSymbolObject
        Return SymbolObject
    End Function

    ''' <summary>The two legs of a pair (spread) series.</summary>
    Public Overridable Property PairDP1() As CNSDPBase
        Get
            Return moPairDP1
        End Get
        Set(ByVal value As CNSDPBase)
            moPairDP1 = value
        End Set
    End Property

    Public Overridable Property PairDP2() As CNSDPBase
        Get
            Return moPairDP2
        End Get
        Set(ByVal value As CNSDPBase)
            moPairDP2 = value
        End Set
    End Property

End Class
