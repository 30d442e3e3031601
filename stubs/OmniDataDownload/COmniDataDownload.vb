' Stand-in for the data vendor's download library (the object behind goOmniDataDownload,
' DravoNo.IOmniDataDownload), whose servers can't be had. It serves what it computes from the
' files of one folder:
'   SYMBOL.csv        the symbol's daily bars: Date (yyyy-MM-dd), Time, Open, High, Low, Close, Volume
'   Rates.csv         the interest rate from a date on: Date, Rate (0.05 for 5%)
'   Earnings.csv      earnings dates: Symbol, Date
'   VendorSymbols.csv the vendor's names of program symbols: Symbol, VendorSymbol
' An option chain is made on the symbol's last bar of the market date: five strikes around the
' close for each of the next two monthly expirations, priced (Black-Scholes) at the close's
' 20-bar historical volatility. The modeled history gives that volatility for each bar.
Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.IO
Imports DravoNo
Imports MivoLor
Imports VTUtility100

Public Class COmniDataDownload
    Implements IOmniDataDownload

    Private Const VOLATILITY_BARS As Integer = 20
    Private Const STRIKES_AROUND As Integer = 2
    Private Const EXPIRATIONS As Integer = 2
    ''' <summary>The shares one listed equity option is for.</summary>
    Private Const CONTRACT_UNIT As Integer = 100

    Private Structure TypeDailyBar
        Public dDate As Date
        Public fOpen, fHigh, fLow, fClose, fVolume As Single
    End Structure

    Private ReadOnly msFolder As String
    Private msUser As String = ""
    Private mbConnected As Boolean
    Private mnBusy As Integer

    ''' <summary>sFolder: the folder of the vendor's files.</summary>
    Public Sub New(ByVal sFolder As String)
        msFolder = sFolder
    End Sub

#Region "Connection"
    Public Sub Initialize(ByVal sUser As String, ByVal sPassword As String, ByVal nTimeOut As Short, ByVal nReTries As Short, ByVal nLoginRetries As Short) Implements IOmniDataDownload.Initialize
        msUser = sUser
    End Sub

    ''' <summary>Connected when the vendor's folder is there.</summary>
    Public Function Connect() As Boolean Implements IOmniDataDownload.Connect
        mbConnected = Directory.Exists(msFolder)
        Return mbConnected
    End Function

    Public Sub Disconnect() Implements IOmniDataDownload.Disconnect
        mbConnected = False
    End Sub

    Public ReadOnly Property Connected() As Boolean Implements IOmniDataDownload.Connected
        Get
            Return mbConnected
        End Get
    End Property

    ''' <summary>True while a download runs.</summary>
    Public ReadOnly Property Busy() As Boolean Implements IOmniDataDownload.Busy
        Get
            Return Threading.Volatile.Read(mnBusy) > 0
        End Get
    End Property

    Public ReadOnly Property VendorName() As String Implements IOmniDataDownload.VendorName
        Get
            Return "OmniData"
        End Get
    End Property

    ''' <summary>Quotes come with the history (the bars' files), not from a separate service.</summary>
    Public ReadOnly Property QuotesSeperate() As Boolean Implements IOmniDataDownload.QuotesSeperate
        Get
            Return False
        End Get
    End Property

    ''' <summary>The vendor's name of a symbol: its entry in VendorSymbols.csv, else the symbol itself.</summary>
    Public Function VendorSymbol(ByVal sOTSymbol As String, ByVal sOTExchange As String, ByVal nSymbolType As enuSymbolType) As String Implements IOmniDataDownload.VendorSymbol
        For Each asRow As String() In ReadRows("VendorSymbols.csv")
            If asRow.Length >= 2 AndAlso String.Equals(asRow(0), sOTSymbol, StringComparison.OrdinalIgnoreCase) Then Return asRow(1)
        Next
        Return sOTSymbol
    End Function
#End Region

#Region "Files"
    Private Function ReadRows(ByVal sFile As String) As List(Of String())
        Dim colRows As New List(Of String())
        Dim sPath As String = Path.Combine(msFolder, sFile)
        If Not File.Exists(sPath) Then Return colRows
        For Each sLine As String In File.ReadAllLines(sPath)
            If sLine.Trim.Length > 0 Then colRows.Add(Array.ConvertAll(sLine.Split(","c), Function(s) s.Trim))
        Next
        Return colRows
    End Function

    ''' <summary>The symbol's daily bars by date (a line that does not read as a bar, such as a header, is skipped); Nothing without a file.</summary>
    Private Function ReadBars(ByVal sSymbol As String) As List(Of TypeDailyBar)
        If Not File.Exists(Path.Combine(msFolder, sSymbol & ".csv")) Then Return Nothing
        Dim colBars As New List(Of TypeDailyBar)
        For Each asRow As String() In ReadRows(sSymbol & ".csv")
            Dim tBar As New TypeDailyBar
            If asRow.Length >= 7 AndAlso Date.TryParseExact(asRow(0), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, tBar.dDate) AndAlso
               Single.TryParse(asRow(2), NumberStyles.Float, CultureInfo.InvariantCulture, tBar.fOpen) AndAlso
               Single.TryParse(asRow(3), NumberStyles.Float, CultureInfo.InvariantCulture, tBar.fHigh) AndAlso
               Single.TryParse(asRow(4), NumberStyles.Float, CultureInfo.InvariantCulture, tBar.fLow) AndAlso
               Single.TryParse(asRow(5), NumberStyles.Float, CultureInfo.InvariantCulture, tBar.fClose) AndAlso
               Single.TryParse(asRow(6), NumberStyles.Float, CultureInfo.InvariantCulture, tBar.fVolume) Then colBars.Add(tBar)
        Next
        colBars.Sort(Function(a, b) a.dDate.CompareTo(b.dDate))
        Return colBars
    End Function

    ''' <summary>The interest rate on the date: the last Rates.csv entry on or before it; 0 without one.</summary>
    Private Function InterestRate(ByVal dDate As Date) As Single
        Dim fRate As Single = 0
        Dim dFrom As Date = Date.MinValue
        For Each asRow As String() In ReadRows("Rates.csv")
            Dim dRow As Date
            Dim fRow As Single
            If asRow.Length >= 2 AndAlso Date.TryParseExact(asRow(0), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, dRow) AndAlso
               Single.TryParse(asRow(1), NumberStyles.Float, CultureInfo.InvariantCulture, fRow) AndAlso dRow <= dDate AndAlso dRow >= dFrom Then
                fRate = fRow
                dFrom = dRow
            End If
        Next
        Return fRate
    End Function

    ''' <summary>The yearly historical volatility of the closes over the 20 bars up to nIndex; 0 with fewer bars.</summary>
    Private Shared Function HistoricalVolatility(ByVal colBars As List(Of TypeDailyBar), ByVal nIndex As Integer) As Double
        If nIndex < VOLATILITY_BARS Then Return 0
        Dim adReturns(VOLATILITY_BARS - 1) As Double
        For i As Integer = 0 To VOLATILITY_BARS - 1
            adReturns(i) = Math.Log(colBars(nIndex - i).fClose / colBars(nIndex - i - 1).fClose)
        Next
        Dim dMean As Double = adReturns.Average
        Return Math.Sqrt(adReturns.Sum(Function(d) (d - dMean) * (d - dMean)) / (VOLATILITY_BARS - 1)) * Math.Sqrt(252)
    End Function

    Private Shared Function LastBarOnOrBefore(ByVal colBars As List(Of TypeDailyBar), ByVal dDate As Date) As Integer
        Return colBars.FindLastIndex(Function(t) t.dDate <= dDate)
    End Function
#End Region

#Region "Bars and quotes"
    Public Function DownloaHistory(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType,
                                   ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nNumRecs As Short, ByRef adArrDate() As Date,
                                   ByRef afArrOpen() As Single, ByRef afArrHigh() As Single, ByRef afArrLow() As Single, ByRef afArrClose() As Single,
                                   ByRef afArrVolume() As Single, ByRef afArrOpenInt() As Single) As Boolean Implements IOmniDataDownload.DownloaHistory
        Threading.Interlocked.Increment(mnBusy)
        Try
            Dim colBars As List(Of TypeDailyBar) = ReadBars(sSymbol)
            If colBars Is Nothing Then Return False
            colBars = colBars.FindAll(Function(t) t.dDate >= dStartDate.Date AndAlso t.dDate <= dEndDate)
            nNumRecs = CShort(Math.Min(Short.MaxValue, colBars.Count))
            ReDim adArrDate(nNumRecs - 1), afArrOpen(nNumRecs - 1), afArrHigh(nNumRecs - 1), afArrLow(nNumRecs - 1), afArrClose(nNumRecs - 1), afArrVolume(nNumRecs - 1), afArrOpenInt(nNumRecs - 1)
            For i As Integer = 0 To nNumRecs - 1
                Dim tBar As TypeDailyBar = colBars(colBars.Count - nNumRecs + i)
                adArrDate(i) = tBar.dDate
                afArrOpen(i) = tBar.fOpen
                afArrHigh(i) = tBar.fHigh
                afArrLow(i) = tBar.fLow
                afArrClose(i) = tBar.fClose
                afArrVolume(i) = tBar.fVolume
            Next
            Return True
        Finally
            Threading.Interlocked.Decrement(mnBusy)
        End Try
    End Function

    ''' <summary>The symbol's bar of the quote date (its last bar on or before it); False without one.</summary>
    Public Function DownloadQuote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dQuoteDate As Date,
                                  ByRef fOpen As Single, ByRef fHigh As Single, ByRef fLow As Single, ByRef fClose As Single, ByRef fVolume As Single,
                                  ByRef fOpenInt As Single) As Boolean Implements IOmniDataDownload.DownloadQuote
        Dim colBars As List(Of TypeDailyBar) = ReadBars(sSymbol)
        If colBars Is Nothing Then Return False
        Dim nIndex As Integer = LastBarOnOrBefore(colBars, dQuoteDate)
        If nIndex < 0 Then Return False
        fOpen = colBars(nIndex).fOpen
        fHigh = colBars(nIndex).fHigh
        fLow = colBars(nIndex).fLow
        fClose = colBars(nIndex).fClose
        fVolume = colBars(nIndex).fVolume
        fOpenInt = 0
        Return True
    End Function

    Public Function DownloadQuotes(ByVal nNumSymbols As Short, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String,
                                   ByRef anSymbolType() As enuSymbolType, ByVal dQuoteDate As Date, ByRef abArrSuccess() As Boolean, ByRef afArrOpen() As Single,
                                   ByRef afArrHigh() As Single, ByRef afArrLow() As Single, ByRef afArrClose() As Single, ByRef afArrVolume() As Single,
                                   ByRef afArrOpenInt() As Single) As Boolean Implements IOmniDataDownload.DownloadQuotes
        ReDim abArrSuccess(nNumSymbols - 1), afArrOpen(nNumSymbols - 1), afArrHigh(nNumSymbols - 1), afArrLow(nNumSymbols - 1), afArrClose(nNumSymbols - 1), afArrVolume(nNumSymbols - 1), afArrOpenInt(nNumSymbols - 1)
        For i As Integer = 0 To nNumSymbols - 1
            abArrSuccess(i) = DownloadQuote(asSymbol(i), asCountry(i), asExchange(i), anSymbolType(i), dQuoteDate, afArrOpen(i), afArrHigh(i), afArrLow(i), afArrClose(i), afArrVolume(i), afArrOpenInt(i))
        Next
        Return Array.IndexOf(abArrSuccess, True) >= 0
    End Function

    ''' <summary>The earnings dates of Earnings.csv for the symbol (every symbol's when ""); their number.</summary>
    Public Function DownloadEarningsCalendar(ByVal sSymbol As String, ByRef asSymbols() As String, ByRef adDates() As Date) As Integer Implements IOmniDataDownload.DownloadEarningsCalendar
        Dim colSymbols As New List(Of String)
        Dim colDates As New List(Of Date)
        For Each asRow As String() In ReadRows("Earnings.csv")
            Dim dDate As Date
            If asRow.Length >= 2 AndAlso (sSymbol.Length = 0 OrElse String.Equals(asRow(0), sSymbol, StringComparison.OrdinalIgnoreCase)) AndAlso
               Date.TryParseExact(asRow(1), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, dDate) Then
                colSymbols.Add(asRow(0))
                colDates.Add(dDate)
            End If
        Next
        asSymbols = colSymbols.ToArray
        adDates = colDates.ToArray
        Return colSymbols.Count
    End Function
#End Region

#Region "Options"
    ''' <summary>The next monthly expirations (third Fridays) after the date.</summary>
    Private Shared Function NextExpirations(ByVal dDate As Date) As List(Of Date)
        Dim colDates As New List(Of Date)
        Dim dMonth As New Date(dDate.Year, dDate.Month, 1)
        While colDates.Count < EXPIRATIONS
            Dim dFriday As Date = dMonth
            While dFriday.DayOfWeek <> DayOfWeek.Friday
                dFriday = dFriday.AddDays(1)
            End While
            dFriday = dFriday.AddDays(14)
            If dFriday > dDate Then colDates.Add(dFriday)
            dMonth = dMonth.AddMonths(1)
        End While
        Return colDates
    End Function

    Private Shared Function StrikeIncrement(ByVal fPrice As Single) As Single
        If fPrice < 25 Then Return 2.5F
        If fPrice < 200 Then Return 5
        Return 10
    End Function

    ''' <summary>The chain of the bar nIndex: its contracts, and the sums of the calls' and puts' volume and open interest.</summary>
    Private Function MakeChain(ByVal sSymbol As String, ByVal colBars As List(Of TypeDailyBar), ByVal nIndex As Integer, ByVal fIV As Single, ByVal fRate As Single,
                               ByRef tCallParams As TypeIVParamsDouble, ByRef tPutParams As TypeIVParamsDouble) As List(Of IOptionContract)
        Dim colChain As New List(Of IOptionContract)
        Dim tBar As TypeDailyBar = colBars(nIndex)
        Dim fIncrement As Single = StrikeIncrement(tBar.fClose)
        Dim fATM As Single = CSng(Math.Round(tBar.fClose / fIncrement)) * fIncrement
        tCallParams = FlatParams(fIV)
        tPutParams = FlatParams(fIV)
        For Each dExpiration As Date In NextExpirations(tBar.dDate)
            For nStep As Integer = -STRIKES_AROUND To STRIKES_AROUND
                Dim fStrike As Single = fATM + nStep * fIncrement
                If fStrike <= 0 Then Continue For
                For Each bCall As Boolean In {True, False}
                    Dim sOption As String = sSymbol.PadRight(6) & dExpiration.ToString("yyMMdd", CultureInfo.InvariantCulture) & If(bCall, "C", "P") & CLng(fStrike * 1000).ToString("00000000")
                    Dim oOption As New COption(sOption, sSymbol, bCall, fStrike, dExpiration) With {.Unit = CONTRACT_UNIT}
                    Dim fLast As Single = Value(bCall, tBar.fClose, fStrike, fRate, fIV, tBar.dDate, dExpiration)
                    Dim fPrev As Single = If(nIndex > 0, Value(bCall, colBars(nIndex - 1).fClose, fStrike, fRate, fIV, colBars(nIndex - 1).dDate, dExpiration), fLast)
                    Dim fDelta, fGamma, fTheta, fVega As Single
                    OptionCalculateDeltaGammaTheta(bCall, tBar.fClose, fStrike, fRate, fIV, tBar.dDate, dExpiration, fDelta, fGamma, fTheta)
                    OptionCalculateVega(bCall, tBar.fClose, fStrike, fRate, fIV, dExpiration, tBar.dDate, fVega)
                    ' Volume falls off with the distance from the money; open interest is ten days of it.
                    Dim fVolume As Single = CSng(Math.Round(tBar.fVolume / 1000 / (1 + Math.Abs(nStep))))
                    colChain.Add(New COptionContract(oOption, tBar.dDate, Math.Max(0, fLast - 0.05F), fLast + 0.05F,
                                                     Value(bCall, tBar.fOpen, fStrike, fRate, fIV, tBar.dDate, dExpiration),
                                                     Value(bCall, If(bCall, tBar.fHigh, tBar.fLow), fStrike, fRate, fIV, tBar.dDate, dExpiration),
                                                     Value(bCall, If(bCall, tBar.fLow, tBar.fHigh), fStrike, fRate, fIV, tBar.dDate, dExpiration),
                                                     fLast, fPrev, fVolume, fVolume, fVolume * 10, fIV, fDelta, fGamma, fTheta, fVega))
                    If bCall Then
                        tCallParams.VolSum += fVolume
                        tCallParams.OISum += fVolume * 10
                    Else
                        tPutParams.VolSum += fVolume
                        tPutParams.OISum += fVolume * 10
                    End If
                Next
            Next
        Next
        Return colChain
    End Function

    Private Shared Function Value(ByVal bCall As Boolean, ByVal fUnderlying As Single, ByVal fStrike As Single, ByVal fRate As Single, ByVal fIV As Single, ByVal dDate As Date, ByVal dExpiration As Date) As Single
        Dim fValue As Single
        CalculateOptionValue(bCall, fUnderlying, fStrike, fRate, fIV, dDate, dExpiration, fValue)
        Return fValue
    End Function

    ''' <summary>The parameters of a flat volatility surface at fIV (the same IV at every strike and expiration).</summary>
    Private Shared Function FlatParams(ByVal fIV As Single) As TypeIVParamsDouble
        Dim tParams As TypeIVParamsDouble
        tParams.IVC = fIV
        tParams.IVAvg = fIV
        Return tParams
    End Function

    ''' <summary>
    ''' The chain of the symbol's last bar on or before dMarketDate, which becomes that bar's
    ''' date, as dLastUpdated; Nothing without the symbol's bars or with too few for its volatility.
    ''' </summary>
    Public Function DownloadOptionChain(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType,
                                        ByRef dMarketDate As Date, ByRef dLastUpdated As Date, ByRef tCallParams As TypeIVParamsDouble,
                                        ByRef tPutParams As TypeIVParamsDouble, ByRef fUnderlyingPrice As Single, ByRef fInterestRate As Single) As IList(Of IOptionContract) Implements IOmniDataDownload.DownloadOptionChain
        Threading.Interlocked.Increment(mnBusy)
        Try
            Dim colBars As List(Of TypeDailyBar) = ReadBars(sSymbol)
            If colBars Is Nothing Then Return Nothing
            Dim nIndex As Integer = LastBarOnOrBefore(colBars, dMarketDate)
            If nIndex < VOLATILITY_BARS Then Return Nothing
            dMarketDate = colBars(nIndex).dDate
            dLastUpdated = colBars(nIndex).dDate
            fUnderlyingPrice = colBars(nIndex).fClose
            fInterestRate = InterestRate(dMarketDate)
            Return MakeChain(sSymbol, colBars, nIndex, CSng(HistoricalVolatility(colBars, nIndex)), fInterestRate, tCallParams, tPutParams)
        Finally
            Threading.Interlocked.Decrement(mnBusy)
        End Try
    End Function

    ''' <summary>
    ''' The modeled record of each bar from dStartDate to dEndDate that has enough bars before it
    ''' for its volatility; False without the symbol's bars.
    ''' </summary>
    Public Function DownloadOptionableHistory(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As enuSymbolType,
                                              ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nNumRecs As Integer,
                                              ByRef atHistory() As TypeOptionableHistoryRecord) As Boolean Implements IOmniDataDownload.DownloadOptionableHistory
        Threading.Interlocked.Increment(mnBusy)
        Try
            Dim colBars As List(Of TypeDailyBar) = ReadBars(sSymbol)
            If colBars Is Nothing Then Return False
            Dim colRecords As New List(Of TypeOptionableHistoryRecord)
            For nIndex As Integer = VOLATILITY_BARS To colBars.Count - 1
                If colBars(nIndex).dDate < dStartDate.Date OrElse colBars(nIndex).dDate > dEndDate Then Continue For
                Dim tCalls, tPuts As TypeIVParamsDouble
                Dim tRecord As TypeOptionableHistoryRecord
                Dim fIV As Single = CSng(HistoricalVolatility(colBars, nIndex))
                tRecord.Date = colBars(nIndex).dDate
                tRecord.fInterestRate = InterestRate(tRecord.Date)
                MakeChain(sSymbol, colBars, nIndex, fIV, tRecord.fInterestRate, tCalls, tPuts)
                tRecord.tParamsCalls = ToSingles(tCalls)
                tRecord.tParamsPuts = ToSingles(tPuts)
                colRecords.Add(tRecord)
            Next
            atHistory = colRecords.ToArray
            nNumRecs = colRecords.Count
            Return True
        Finally
            Threading.Interlocked.Decrement(mnBusy)
        End Try
    End Function

    Private Shared Function ToSingles(ByVal tParams As TypeIVParamsDouble) As DravoNo.TypeIVParams
        Dim tSingles As DravoNo.TypeIVParams
        tSingles.IVA = CSng(tParams.IVA)
        tSingles.IVB = CSng(tParams.IVB)
        tSingles.IVC = CSng(tParams.IVC)
        tSingles.IVD = CSng(tParams.IVD)
        tSingles.IVE = CSng(tParams.IVE)
        tSingles.IVAvg = CSng(tParams.IVAvg)
        tSingles.VolSum = CSng(tParams.VolSum)
        tSingles.OISum = CSng(tParams.OISum)
        Return tSingles
    End Function
#End Region

End Class
