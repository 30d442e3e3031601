Imports DravoNo
Imports VTUtility100

''' <summary>
''' The real-time record of one symbol, handed out by CDataServer: the last quote's fields, the
''' symbol's price series (one CDP for each periodicity and compression asked for, all made from the
''' bars the feed serves), and the clients notified of the symbol's trades and bars.
''' </summary>
<ComClass(CRTDataClassID, CRTDataInterfaceID)> _
Public Class CRTData
    Implements IOTRTData

    Private ReadOnly moServer As CDataServer
    Private ReadOnly msSymbol As String
    Private ReadOnly msCountry As String
    Private ReadOnly msExchange As String
    Private ReadOnly mnSymbolType As enuSymbolType
    Private ReadOnly mcolFields As New Dictionary(Of enuField, Double)
    Private ReadOnly mcolDPs As New Dictionary(Of String, CDP)
    Private moBaseDP As CDP
    Private mdTradeTime As Date
    ''' <summary>How many clients hold this record (CDataServer counts them).</summary>
    Friend mnReferences As Integer
    Friend ReadOnly mcolNotify As New List(Of IOTDataNotify)
    Friend ReadOnly mcolNotifyTicks As New List(Of IOTDataNotifyTicks)

    Public Sub New()
        Me.New(Nothing, String.Empty, String.Empty, String.Empty, enuSymbolType.enuSymbolTypeInvalid)
    End Sub

    Friend Sub New(ByVal oServer As CDataServer, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        moServer = oServer
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
    End Sub

    Friend ReadOnly Property Server() As CDataServer
        Get
            Return moServer
        End Get
    End Property

    Public ReadOnly Property Symbol() As String Implements IOTRTData.Symbol
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property Country() As String Implements IOTRTData.Country
        Get
            Return msCountry
        End Get
    End Property

    Public ReadOnly Property Exchange() As String Implements IOTRTData.Exchange
        Get
            Return msExchange
        End Get
    End Property

    Public ReadOnly Property SymbolType() As enuSymbolType Implements IOTRTData.SymbolType
        Get
            Return mnSymbolType
        End Get
    End Property

    ''' <summary>The feed serves no company names: a symbol is named by its ticker.</summary>
    Public ReadOnly Property Name() As String Implements IOTRTData.Name
        Get
            Return msSymbol
        End Get
    End Property

    ''' <summary>The feed serves no industry groups.</summary>
    Public ReadOnly Property Group() As String Implements IOTRTData.Group
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>The last quote's value of the field; 0 before the symbol has a quote or its bars.</summary>
    Public Function GetRTFieldDouble(ByVal nField As enuField) As Double Implements IOTRTData.GetRTFieldDouble
        Dim fValue As Double
        SyncLock mcolFields
            mcolFields.TryGetValue(nField, fValue)
        End SyncLock
        Return fValue
    End Function

    ''' <summary>When the last trade was made (Date.MinValue before the first).</summary>
    Public ReadOnly Property TradeTime() As Date
        Get
            Return mdTradeTime
        End Get
    End Property

    Public Function DP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTRTData.DP
        Return GetDP(nPeriodicity, nCompression)
    End Function

    ''' <summary>
    ''' The symbol's series in the periodicity and compression: the bars the feed serves, or made from
    ''' them for a coarser period (days into weeks …). Nothing when the feed has no bars for the
    ''' symbol or they are finer than the period asked for.
    ''' </summary>
    Public Function GetDP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CDP
        Dim sKey As String = CStr(nPeriodicity) & "," & CStr(nCompression)
        Dim oDP As CDP = Nothing

        SyncLock mcolDPs
            If mcolDPs.TryGetValue(sKey, oDP) Then Return oDP
            If moBaseDP Is Nothing Then
                If Not LoadBaseDP() Then Return Nothing
                If mcolDPs.TryGetValue(sKey, oDP) Then Return oDP
            End If
            oDP = TryCast(moBaseDP.GetDP(enuDPConfirmation.enuDPConfirmationTimeFrame, nPeriodicity, nCompression), CDP)
            If oDP Is Nothing Then Return Nothing
            If oDP IsNot moBaseDP Then oDP.SetPeriod(nPeriodicity, nCompression)
            mcolDPs.Add(sKey, oDP)
        End SyncLock
        Return oDP
    End Function

    ''' <summary>Drops the series read so far: the next GetDP reads the symbol's bars from the feed again.</summary>
    Public Sub Reload()
        SyncLock mcolDPs
            mcolDPs.Clear()
            moBaseDP = Nothing
        End SyncLock
    End Sub

    ''' <summary>The series loaded so far.</summary>
    Friend Function LoadedDPs() As List(Of CDP)
        SyncLock mcolDPs
            Return New List(Of CDP)(mcolDPs.Values)
        End SyncLock
    End Function

    ''' <summary>Reads the symbol's bars from the feed; the last bar gives the quote until a trade comes.</summary>
    Private Function LoadBaseDP() As Boolean
        Dim adDate() As Date = Nothing, afOpen() As Single = Nothing, afHigh() As Single = Nothing
        Dim afLow() As Single = Nothing, afClose() As Single = Nothing, afVolume() As Single = Nothing
        Dim nMinutes As Integer
        Dim nLast As Integer

        If moServer Is Nothing OrElse Not moServer.Feed.LoadBars(msSymbol, adDate, afOpen, afHigh, afLow, afClose, afVolume, nMinutes) Then Return False
        If nMinutes = 0 Then
            moBaseDP = New CDP(Me, enuPeriodicity.enuPeriodDaily, 1)
        Else
            moBaseDP = New CDP(Me, enuPeriodicity.enuPeriodMinutes, CShort(nMinutes))
        End If
        moBaseDP.SetBars(adDate, afOpen, afHigh, afLow, afClose, afVolume)
        mcolDPs.Add(CStr(moBaseDP.Periodicity) & "," & CStr(moBaseDP.Compression), moBaseDP)

        nLast = adDate.Length - 1
        If nLast >= 0 Then
            SyncLock mcolFields
                mcolFields(enuField.enuFieldLast) = afClose(nLast)
                mcolFields(enuField.enuFieldClose) = afClose(nLast)
                If nLast > 0 Then mcolFields(enuField.enuFieldPrevClose) = afClose(nLast - 1)
                mcolFields(enuField.enuFieldOpen) = afOpen(nLast)
                mcolFields(enuField.enuFieldHigh) = afHigh(nLast)
                mcolFields(enuField.enuFieldLow) = afLow(nLast)
                mcolFields(enuField.enuFieldVolume) = afVolume(nLast)
            End SyncLock
            mdTradeTime = adDate(nLast)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Takes the trades the feed reports: the quote follows each, and each loaded series updates its
    ''' current bar or adds one. Gives for each series how many bars it added.
    ''' </summary>
    Friend Function AddTrades(ByVal adTimes() As Date, ByVal afPrices() As Single, ByVal afSizes() As Single) As Dictionary(Of CDP, Integer)
        Dim colNewBars As New Dictionary(Of CDP, Integer)
        Dim bNewDay As Boolean

        For Each oDP As CDP In LoadedDPs()
            colNewBars.Add(oDP, 0)
        Next
        For i As Integer = 0 To adTimes.Length - 1
            SyncLock mcolFields
                bNewDay = adTimes(i).Date > mdTradeTime.Date
                If bNewDay Then
                    If mcolFields.ContainsKey(enuField.enuFieldLast) Then mcolFields(enuField.enuFieldPrevClose) = mcolFields(enuField.enuFieldLast)
                    mcolFields(enuField.enuFieldOpen) = afPrices(i)
                    mcolFields(enuField.enuFieldHigh) = afPrices(i)
                    mcolFields(enuField.enuFieldLow) = afPrices(i)
                    mcolFields(enuField.enuFieldVolume) = 0
                End If
                mcolFields(enuField.enuFieldHigh) = Math.Max(GetField(enuField.enuFieldHigh, afPrices(i)), afPrices(i))
                mcolFields(enuField.enuFieldLow) = Math.Min(GetField(enuField.enuFieldLow, afPrices(i)), afPrices(i))
                mcolFields(enuField.enuFieldLast) = afPrices(i)
                mcolFields(enuField.enuFieldClose) = afPrices(i)
                mcolFields(enuField.enuFieldTradeSize) = afSizes(i)
                mcolFields(enuField.enuFieldVolume) = GetField(enuField.enuFieldVolume, 0) + afSizes(i)
                mcolFields(enuField.enuFieldTradeTime) = adTimes(i).ToOADate()
                If mcolFields.ContainsKey(enuField.enuFieldPrevClose) Then
                    mcolFields(enuField.enuFieldNet) = afPrices(i) - mcolFields(enuField.enuFieldPrevClose)
                    If mcolFields(enuField.enuFieldPrevClose) <> 0 Then mcolFields(enuField.enuFieldNetPct) = 100 * mcolFields(enuField.enuFieldNet) / mcolFields(enuField.enuFieldPrevClose)
                End If
                mdTradeTime = adTimes(i)
            End SyncLock
            For Each oDP As CDP In New List(Of CDP)(colNewBars.Keys)
                If oDP.AddTrade(adTimes(i), afPrices(i), afSizes(i)) Then colNewBars(oDP) += 1
            Next
        Next
        Return colNewBars
    End Function

    Private Function GetField(ByVal nField As enuField, ByVal fDefault As Double) As Double
        Dim fValue As Double
        If mcolFields.TryGetValue(nField, fValue) Then Return fValue
        Return fDefault
    End Function

End Class
