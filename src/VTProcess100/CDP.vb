Imports DravoNo
Imports VTUtility100

''' <summary>
''' A symbol's price series in one periodicity and compression, as its CRTData loads it from the data
''' feed and keeps it current with each trade the feed reports.
''' </summary>
Public Class CDP
    Inherits COTDPBase

    Private ReadOnly moRTData As CRTData

    Friend Sub New(ByVal oRTData As CRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        moRTData = oRTData
        Symbol = oRTData.Symbol
        Country = oRTData.Country
        Exchange = oRTData.Exchange
        SymbolType = oRTData.SymbolType
        SetPeriod(nPeriodicity, nCompression)
        TradePeriodPC = New CTradePeriod(Me)
        SetCalculation(CStr(CInt(enuDPCalculationType.enuDPCalculationTypeVolatility)), New CVolatility)
    End Sub

    Friend Sub SetPeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Periodicity = nPeriodicity
        Compression = nCompression
        Period = New CPeriod(nPeriodicity, nCompression)
    End Sub

    ''' <summary>The real-time record of the series' symbol.</summary>
    Public ReadOnly Property RTData() As CRTData
        Get
            Return moRTData
        End Get
    End Property

    ''' <summary>
    ''' The symbol's options (chain and modeled history) from the program's options data manager,
    ''' taken on first use; it answers for a user not entitled to option data with no options.
    ''' </summary>
    Public Overrides Property OptionData() As IOptionable
        Get
            If MyBase.OptionData Is Nothing AndAlso modUtilityMain.goOptionsDataManager IsNot Nothing Then
                MyBase.OptionData = modUtilityMain.goOptionsDataManager.LoadOptionable(Symbol, Country, Exchange, SymbolType)
            End If
            Return MyBase.OptionData
        End Get
        Set(ByVal value As IOptionable)
            MyBase.OptionData = value
        End Set
    End Property

    ''' <summary>Whether the symbol has options: its option data says so.</summary>
    Public Overrides ReadOnly Property SupportsOptions() As Boolean
        Get
            Return OptionData IsNot Nothing AndAlso OptionData.SupportsOptions
        End Get
    End Property

    ''' <summary>Another symbol's series, from the same data server.</summary>
    Public Overrides Function GetDPExEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bKeepReference As Boolean) As COTDPBase
        Dim oRTData As CRTData = moRTData.Server.GetReference(sSymbol, sCountry, sExchange, nSymbolType, Me)
        Dim oDP As CDP = oRTData.GetDP(nPeriodicity, nCompression)
        If Not bKeepReference Then moRTData.Server.FreeReference(oRTData, Me)
        Return oDP
    End Function

    ''' <summary>
    ''' Adds one trade: it updates the current bar when the trade falls in its period, else it starts
    ''' a new bar. True when a bar was added. A trade before the current bar's period is left out.
    ''' </summary>
    Friend Function AddTrade(ByVal dTime As Date, ByVal fPrice As Single, ByVal fSize As Single) As Boolean
        Dim nLast As Integer = NumRec - 1
        Dim nTBO As Integer = ConvertDateToTBO(dTime, Periodicity, Compression)
        Dim nLastTBO As Integer
        Dim adDate() As Date = ArrDate, afOpen() As Single = ArrOpen, afHigh() As Single = ArrHigh
        Dim afLow() As Single = ArrLow, afClose() As Single = ArrClose, afVolume() As Single = ArrVolume

        If nLast >= 0 Then
            nLastTBO = ConvertDateToTBO(adDate(nLast), Periodicity, Compression)
            If nTBO < nLastTBO Then Return False
            If nTBO = nLastTBO Then
                afHigh(nLast) = Math.Max(afHigh(nLast), fPrice)
                afLow(nLast) = Math.Min(afLow(nLast), fPrice)
                afClose(nLast) = fPrice
                afVolume(nLast) += fSize
                If Periodicity > enuPeriodicity.enuPeriodDaily Then adDate(nLast) = dTime.Date
                SetBars(adDate, afOpen, afHigh, afLow, afClose, afVolume)
                LastUpdated = dTime
                Return False
            End If
        End If

        nLast += 1
        ReDim Preserve adDate(nLast), afOpen(nLast), afHigh(nLast), afLow(nLast), afClose(nLast), afVolume(nLast)
        adDate(nLast) = If(Periodicity = enuPeriodicity.enuPeriodMinutes, ConvertTBOToDate(nTBO, Periodicity, Compression), dTime.Date)
        afOpen(nLast) = fPrice
        afHigh(nLast) = fPrice
        afLow(nLast) = fPrice
        afClose(nLast) = fPrice
        afVolume(nLast) = fSize
        SetBars(adDate, afOpen, afHigh, afLow, afClose, afVolume)
        LastUpdated = dTime
        Return True
    End Function

End Class
