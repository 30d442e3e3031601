Option Strict On
Option Explicit On

Imports DravoNo
Imports VTUtility100

''' <summary>
''' One contract of an option chain: its terms (Contract) and the quote the data vendor gave for
''' it on Date. The Hist* values are the contract's theoretical values on a bar of its underlying
''' (Black-Scholes at the interest rate and implied volatility that the underlying's option data
''' give for the bar's date).
''' </summary>
Public Class COptionContract
    Implements IOptionContract

    Private moContract As IOption
    Private mdDate As Date
    Private mfBid As Single
    Private mfAsk As Single
    Private mfOpen As Single
    Private mfHigh As Single
    Private mfLow As Single
    Private mfLast As Single
    Private mfPrevClose As Single
    Private mfVolume As Single
    Private mfPrevVolume As Single
    Private mfOpenInterest As Single
    Private mfIV As Single
    Private mfDelta As Single
    Private mfGamma As Single
    Private mfTheta As Single
    Private mfVega As Single

    Public Sub New(ByVal oContract As IOption, ByVal dDate As Date, ByVal fBid As Single, ByVal fAsk As Single, ByVal fOpen As Single, ByVal fHigh As Single, ByVal fLow As Single, ByVal fLast As Single, ByVal fPrevClose As Single, ByVal fVolume As Single, ByVal fPrevVolume As Single, ByVal fOpenInterest As Single, ByVal fIV As Single, ByVal fDelta As Single, ByVal fGamma As Single, ByVal fTheta As Single, ByVal fVega As Single)
        moContract = oContract
        mdDate = dDate
        mfBid = fBid
        mfAsk = fAsk
        mfOpen = fOpen
        mfHigh = fHigh
        mfLow = fLow
        mfLast = fLast
        mfPrevClose = fPrevClose
        mfVolume = fVolume
        mfPrevVolume = fPrevVolume
        mfOpenInterest = fOpenInterest
        mfIV = fIV
        mfDelta = fDelta
        mfGamma = fGamma
        mfTheta = fTheta
        mfVega = fVega
    End Sub

    ''' <summary>A contract as ToBinary wrote it.</summary>
    Friend Sub New(ByVal oReader As IO.BinaryReader)
        moContract = New COption
        moContract.FromBinary(oReader)
        mdDate = New Date(oReader.ReadInt64)
        mfBid = oReader.ReadSingle
        mfAsk = oReader.ReadSingle
        mfOpen = oReader.ReadSingle
        mfHigh = oReader.ReadSingle
        mfLow = oReader.ReadSingle
        mfLast = oReader.ReadSingle
        mfPrevClose = oReader.ReadSingle
        mfVolume = oReader.ReadSingle
        mfPrevVolume = oReader.ReadSingle
        mfOpenInterest = oReader.ReadSingle
        mfIV = oReader.ReadSingle
        mfDelta = oReader.ReadSingle
        mfGamma = oReader.ReadSingle
        mfTheta = oReader.ReadSingle
        mfVega = oReader.ReadSingle
    End Sub

    Friend Sub ToBinary(ByVal oWriter As IO.BinaryWriter)
        moContract.ToBinary(oWriter)
        oWriter.Write(mdDate.Ticks)
        oWriter.Write(mfBid)
        oWriter.Write(mfAsk)
        oWriter.Write(mfOpen)
        oWriter.Write(mfHigh)
        oWriter.Write(mfLow)
        oWriter.Write(mfLast)
        oWriter.Write(mfPrevClose)
        oWriter.Write(mfVolume)
        oWriter.Write(mfPrevVolume)
        oWriter.Write(mfOpenInterest)
        oWriter.Write(mfIV)
        oWriter.Write(mfDelta)
        oWriter.Write(mfGamma)
        oWriter.Write(mfTheta)
        oWriter.Write(mfVega)
    End Sub

    Public Property Contract() As IOption Implements IOptionContract.Contract
        Get
            Return moContract
        End Get
        Set(ByVal value As IOption)
            moContract = value
        End Set
    End Property

    Public ReadOnly Property [Date]() As Date Implements IOptionContract.Date
        Get
            Return mdDate
        End Get
    End Property

    Public ReadOnly Property Bid() As Single Implements IOptionContract.Bid
        Get
            Return mfBid
        End Get
    End Property

    Public ReadOnly Property Ask() As Single Implements IOptionContract.Ask
        Get
            Return mfAsk
        End Get
    End Property

    Public ReadOnly Property [Open]() As Single Implements IOptionContract.Open
        Get
            Return mfOpen
        End Get
    End Property

    Public ReadOnly Property High() As Single Implements IOptionContract.High
        Get
            Return mfHigh
        End Get
    End Property

    Public ReadOnly Property Low() As Single Implements IOptionContract.Low
        Get
            Return mfLow
        End Get
    End Property

    Public ReadOnly Property Last() As Single Implements IOptionContract.Last
        Get
            Return mfLast
        End Get
    End Property

    Public ReadOnly Property PrevClose() As Single Implements IOptionContract.PrevClose
        Get
            Return mfPrevClose
        End Get
    End Property

    Public ReadOnly Property Volume() As Single Implements IOptionContract.Volume
        Get
            Return mfVolume
        End Get
    End Property

    Public ReadOnly Property PrevVolume() As Single Implements IOptionContract.PrevVolume
        Get
            Return mfPrevVolume
        End Get
    End Property

    Public ReadOnly Property OpenInterest() As Single Implements IOptionContract.OpenInterest
        Get
            Return mfOpenInterest
        End Get
    End Property

    Public ReadOnly Property IV() As Single Implements IOptionContract.IV
        Get
            Return mfIV
        End Get
    End Property

    Public ReadOnly Property Delta() As Single Implements IOptionContract.Delta
        Get
            Return mfDelta
        End Get
    End Property

    Public ReadOnly Property Gamma() As Single Implements IOptionContract.Gamma
        Get
            Return mfGamma
        End Get
    End Property

    Public ReadOnly Property Theta() As Single Implements IOptionContract.Theta
        Get
            Return mfTheta
        End Get
    End Property

    Public ReadOnly Property Vega() As Single Implements IOptionContract.Vega
        Get
            Return mfVega
        End Get
    End Property

    Public ReadOnly Property Change() As Single Implements IOptionContract.Change
        Get
            Return mfLast - mfPrevClose
        End Get
    End Property

    ''' <summary>The change in percent of the previous close; 0 without a previous close.</summary>
    Public ReadOnly Property ChangePct() As Single Implements IOptionContract.ChangePct
        Get
            If mfPrevClose = 0 Then Return 0
            Return Change / mfPrevClose * 100
        End Get
    End Property

#Region "Theoretical values on the underlying's bars"
    ''' <summary>The interest rate and implied volatility of the bar's date; False when the underlying has no option data for it.</summary>
    Private Function GetStats(ByVal oDp As CNSDPBase, ByVal nRec As Integer, ByRef fInterest As Single, ByRef fIV As Single) As Boolean
        If oDp.OptionData Is Nothing Then Return False
        Return oDp.OptionData.GetOptionStats(oDp.Date(nRec), moContract.Call, moContract.StrikePrice, moContract.ExpirationDate, oDp.Close(nRec), fInterest, fIV)
    End Function

    Private Function TheoreticalValue(ByVal oDp As CNSDPBase, ByVal nRec As Integer, ByVal fUnderlying As Single) As Single
        Dim fInterest, fIV, fValue As Single
        If Not GetStats(oDp, nRec, fInterest, fIV) Then Return 0
        CalculateOptionValue(moContract.Call, fUnderlying, moContract.StrikePrice, fInterest, fIV, oDp.Date(nRec), moContract.ExpirationDate, fValue)
        Return fValue
    End Function

    Public ReadOnly Property HistClose(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistClose
        Get
            Return TheoreticalValue(oDp, nRec, oDp.Close(nRec))
        End Get
    End Property

    Public ReadOnly Property HistOpen(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistOpen
        Get
            Return TheoreticalValue(oDp, nRec, oDp.Open(nRec))
        End Get
    End Property

    ''' <summary>A call is worth most at the underlying's high, a put at its low.</summary>
    Public ReadOnly Property HistHigh(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistHigh
        Get
            Return TheoreticalValue(oDp, nRec, If(moContract.Call, oDp.High(nRec), oDp.Low(nRec)))
        End Get
    End Property

    Public ReadOnly Property HistLow(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistLow
        Get
            Return TheoreticalValue(oDp, nRec, If(moContract.Call, oDp.Low(nRec), oDp.High(nRec)))
        End Get
    End Property

    Public ReadOnly Property HistIV(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistIV
        Get
            Dim fInterest, fIV As Single
            If Not GetStats(oDp, nRec, fInterest, fIV) Then Return 0
            Return fIV
        End Get
    End Property

    Public ReadOnly Property HistInterest(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistInterest
        Get
            Dim fInterest, fIV As Single
            If Not GetStats(oDp, nRec, fInterest, fIV) Then Return 0
            Return fInterest
        End Get
    End Property

    ''' <summary>Delta (0), gamma (1) or theta (2) at the bar's close.</summary>
    Private Function HistGreek(ByVal oDp As CNSDPBase, ByVal nRec As Integer, ByVal nGreek As Integer) As Single
        Dim fInterest, fIV As Single
        Dim afGreeks(2) As Single
        If Not GetStats(oDp, nRec, fInterest, fIV) Then Return 0
        OptionCalculateDeltaGammaTheta(moContract.Call, oDp.Close(nRec), moContract.StrikePrice, fInterest, fIV, oDp.Date(nRec), moContract.ExpirationDate, afGreeks(0), afGreeks(1), afGreeks(2))
        Return afGreeks(nGreek)
    End Function

    Public ReadOnly Property HistDelta(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistDelta
        Get
            Return HistGreek(oDp, nRec, 0)
        End Get
    End Property

    Public ReadOnly Property HistGamma(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistGamma
        Get
            Return HistGreek(oDp, nRec, 1)
        End Get
    End Property

    Public ReadOnly Property HistTheta(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single Implements IOptionContract.HistTheta
        Get
            Return HistGreek(oDp, nRec, 2)
        End Get
    End Property

    ''' <summary>The theoretical value at the close of the underlying's last bar.</summary>
    Default Public ReadOnly Property TheoreticalLast(ByVal oDp As CNSDPBase) As Single Implements IOptionContract.TheoreticalLast
        Get
            Return HistClose(oDp, oDp.NumRec - 1)
        End Get
    End Property
#End Region

End Class
