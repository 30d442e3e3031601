Imports DravoNo

''' <summary>
''' A series' Volatility calculation (COTDPBase.GetDPCalculation with enuVolatility): by record, the
''' historical volatility of the closes (over VOLATILITY_BARS bars, a year's worth) and the
''' underlying's implied volatility from its option data, raised by the multiplier that parameter 0
''' holds (a fraction: 0.1 for 10% more, which the option tools set).
''' </summary>
Public Class CVolatility
    Inherits CCalculationsBase

    Private Const VOLATILITY_BARS As Integer = 20
    Private Const BARS_A_YEAR As Integer = 252

    Private mafHistorical() As Single = New Single() {}
    Private mafImplied() As Single = New Single() {}
    Private mtCurveSettings As TypeOptionCurvesInfo

    ''' <summary>Works the volatilities out from record nStartRec to the last record of oDP.</summary>
    Public Overrides Sub Calculate(ByVal oDP As COTDPBase, ByVal nStartRec As Integer)
        Dim afClose() As Single = oDP.ArrClose
        Dim adDate() As Date = oDP.ArrDate
        Dim fMultiplier As Single = 1 + ParameterValue(0)
        ReDim Preserve mafHistorical(oDP.NumRec - 1)
        ReDim Preserve mafImplied(oDP.NumRec - 1)
        For nRec As Integer = Math.Max(0, nStartRec) To oDP.NumRec - 1
            mafHistorical(nRec) = Historical(afClose, nRec)
            If oDP.OptionData IsNot Nothing Then mafImplied(nRec) = oDP.OptionData.ImpliedVolatilityUnderlier(adDate(nRec)) * fMultiplier
        Next
    End Sub

    ''' <summary>The yearly standard deviation of the log returns of the closes up to nRec; 0 before there are enough.</summary>
    Private Shared Function Historical(ByVal afClose() As Single, ByVal nRec As Integer) As Single
        Dim dSum As Double, dSquares As Double, dReturn As Double
        If nRec < VOLATILITY_BARS Then Return 0
        For i As Integer = nRec - VOLATILITY_BARS + 1 To nRec
            If afClose(i) <= 0 OrElse afClose(i - 1) <= 0 Then Return 0
            dReturn = Math.Log(afClose(i) / afClose(i - 1))
            dSum += dReturn
            dSquares += dReturn * dReturn
        Next
        Return CSng(Math.Sqrt(Math.Max(0, (dSquares - dSum * dSum / VOLATILITY_BARS) / (VOLATILITY_BARS - 1)) * BARS_A_YEAR))
    End Function

    Public Overrides ReadOnly Property NumArrays() As Integer
        Get
            Return 2
        End Get
    End Property

    Public Overrides ReadOnly Property ArrayName(ByVal nIndex As Integer) As String
        Get
            Return If(nIndex = 0, "Historical Volatility", "Implied Volatility")
        End Get
    End Property

    Public Overrides ReadOnly Property ArraySingleData(ByVal nIndex As Integer) As Single()
        Get
            Return If(nIndex = 0, mafHistorical, mafImplied)
        End Get
    End Property

    ''' <summary>The array's last value.</summary>
    Public Overrides ReadOnly Property SingleData(ByVal nIndex As Integer) As Single
        Get
            Dim afData() As Single = ArraySingleData(nIndex)
            If afData.Length = 0 Then Return 0
            Return afData(afData.Length - 1)
        End Get
    End Property

    Public Overrides ReadOnly Property BooleanValue(ByVal nIndex As Integer) As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Property OptionCurveSettings() As TypeOptionCurvesInfo
        Get
            Return mtCurveSettings
        End Get
        Set(ByVal value As TypeOptionCurvesInfo)
            mtCurveSettings = value
        End Set
    End Property

    ''' <summary>A volatility draws no option curves.</summary>
    Public Overrides ReadOnly Property OptionCurvesValues() As Single()
        Get
            Return New Single() {}
        End Get
    End Property

End Class
