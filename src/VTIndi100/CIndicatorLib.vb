Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' The indicator library that scripts and plug-ins compute their series with. Every ind… function
''' takes a first and an end index (callers pass either the bar count or the last index; both are
''' clamped to the input), the input series and the parameters, and hands back output arrays as
''' long as the input, with 0 for bars before the first full period. A function returns False
''' when an input is missing, a period is below 1, or the series is shorter than the period.
''' </summary>
Public Class CIndicatorLib
    Inherits CIndicatorLibBase

    ''' <summary>Marker the library uses for a value it has none for. CleanData replaces it.</summary>
    Public Const FLT_FLOOR As Single = -3.4028235E+38F

    ''' <summary>
    ''' The class declares no fields of its own; every ind… function reads only its arguments and
    ''' writes only its outputs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Replaces every value that is not a number (NaN, ±Infinity or the FLT_FLOOR marker) with 0.
    ''' Returns False when it had to replace anything or the array is Nothing.
    ''' </summary>
    Public Shared Function CleanData(ByRef afData() As Single) As Boolean
        ' A Nothing array is reported as not clean and left as it is.
        If afData Is Nothing Then Return False
        Dim bClean As Boolean = True
        For i As Integer = 0 To afData.Length - 1
            ' FLT_FLOOR equals the smallest finite Single, so the comparison matches only the
            ' marker itself; negative infinity is already caught by IsInfinity.
            If Single.IsNaN(afData(i)) OrElse Single.IsInfinity(afData(i)) OrElse afData(i) <= FLT_FLOOR Then
                afData(i) = 0
                bClean = False
            End If
        Next
        ' The array is changed in place, so the caller's data is cleaned even when False comes
        ' back.
        Return bClean
    End Function

#Region "Helpers"

    ' First and last bar to compute, from the two index arguments and the input length.
    Private Shared Function Range(ByVal afData() As Single, ByVal nStart As Integer, ByVal nEnd As Integer, ByRef nFirst As Integer, ByRef nLast As Integer) As Boolean
        ' Both index arguments are ordered and clamped, so (0, 100) and (0, 99) on 100 bars both
        ' give bars 0 to 99, and swapped arguments give the same span.
        If afData Is Nothing OrElse afData.Length = 0 Then Return False
        ' A negative index is raised to 0: (0, -1) on 100 bars gives the single bar 0.
        nFirst = Math.Max(0, Math.Min(nStart, nEnd))
        nLast = Math.Min(Math.Max(nStart, nEnd), afData.Length - 1)
        ' Fails only when the lower index lies past the data, e.g. (150, 200) on 100 bars gives
        ' first 150, last 99.
        Return nFirst <= nLast
    End Function

    ' As Range, and the series holds at least nNeed bars from nFirst on.
    Private Shared Function Range(ByVal afData() As Single, ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nNeed As Integer, ByRef nFirst As Integer, ByRef nLast As Integer) As Boolean
        ' A period of 0 or less is rejected here; callers that pass nPeriods + 1 must check
        ' nPeriods themselves, since a period of 0 would still ask for one bar.
        If nNeed < 1 Then Return False
        If Not Range(afData, nStart, nEnd, nFirst, nLast) Then Return False
        ' Example: first 0, last 9 holds 10 bars, so a need of 10 passes and 11 fails.
        Return nLast - nFirst + 1 >= nNeed
    End Function

    ''' <summary>
    ''' Only Nothing is checked; the other arrays are indexed over the span taken from the first
    ''' array, so they need at least its length.
    ''' </summary>
    Private Shared Function AllSet(ByVal ParamArray aaf()() As Single) As Boolean
        For Each af As Single() In aaf
            If af Is Nothing Then Return False
        Next
        Return True
    End Function

    Private Shared Function Div(ByVal dNum As Double, ByVal dDen As Double) As Single
        ' A zero denominator yields 0 instead of Infinity or NaN, so flat ranges and zero prices
        ' give 0 in every ratio below.
        If dDen = 0 Then Return 0
        Return CSng(dNum / dDen)
    End Function

    ' Simple moving average of afData from bar nFrom on; first value at nFrom + n - 1.
    Private Shared Function SMA(ByVal afData() As Single, ByVal nFrom As Integer, ByVal nLast As Integer, ByVal n As Integer) As Single()
        ' The output is as long as the input, with 0 before the first full window; starting at
        ' nFrom lets a chained average skip the leading zeros of an earlier output.
        Dim af(afData.Length - 1) As Single
        Dim dSum As Double = 0
        For i As Integer = nFrom To nLast
            dSum += afData(i)
            ' Drops the bar leaving the window. Example n = 3 on 1, 2, 3, 4: bar 2 sums 6 giving
            ' 2, bar 3 sums 10 - 1 = 9 giving 3.
            If i - n >= nFrom Then dSum -= afData(i - n)
            ' A value is written only once n bars from nFrom have been summed.
            If i - nFrom + 1 >= n Then af(i) = CSng(dSum / n)
        Next
        Return af
    End Function

    ' Exponential moving average (alpha = 2/(n+1)) seeded with the SMA of the first n bars.
    Private Shared Function EMA(ByVal afData() As Single, ByVal nFrom As Integer, ByVal nLast As Integer, ByVal n As Integer) As Single()
        ' Period 9 gives alpha 0.2; period 1 gives alpha 1, so the output equals the input.
        Return Smooth(afData, nFrom, nLast, n, 2.0 / (n + 1))
    End Function

    ' Wilder's smoothing (alpha = 1/n) seeded with the SMA of the first n bars.
    Private Shared Function Wilder(ByVal afData() As Single, ByVal nFrom As Integer, ByVal nLast As Integer, ByVal n As Integer) As Single()
        ' Period 14 gives alpha 1/14, the same weight an exponential average of 27 periods would
        ' use.
        Return Smooth(afData, nFrom, nLast, n, 1.0 / n)
    End Function

    ''' <summary>
    ''' The first n - 1 bars only accumulate, bar n seeds the series with their mean, and later bars
    ''' move toward each new value by alpha of the gap.
    ''' </summary>
    Private Shared Function Smooth(ByVal afData() As Single, ByVal nFrom As Integer, ByVal nLast As Integer, ByVal n As Integer, ByVal dAlpha As Double) As Single()
        Dim af(afData.Length - 1) As Single
        Dim dSum As Double = 0
        Dim dPrev As Double = 0
        For i As Integer = nFrom To nLast
            If i - nFrom + 1 < n Then
                dSum += afData(i)
            ElseIf i - nFrom + 1 = n Then
                dSum += afData(i)
                dPrev = dSum / n
                af(i) = CSng(dPrev)
            Else
                ' Example alpha 0.5 on 3, 6, 9, 12 with n = 3: the seed at bar 2 is 6, then bar 3
                ' gives 6 + 0.5 × (12 - 6) = 9.
                dPrev = dPrev + dAlpha * (afData(i) - dPrev)
                af(i) = CSng(dPrev)
            End If
        Next
        Return af
    End Function

    Private Shared Function WMA(ByVal afData() As Single, ByVal nFrom As Integer, ByVal nLast As Integer, ByVal n As Integer) As Single()
        Dim af(afData.Length - 1) As Single
        ' Weights run from n for the newest bar down to 1 for the oldest, and the denominator is
        ' their sum.
        Dim dDen As Double = n * (n + 1) / 2.0
        For i As Integer = nFrom + n - 1 To nLast
            Dim dSum As Double = 0
            For k As Integer = 0 To n - 1
                ' Each window is summed afresh. Example n = 3 on 1, 2, 3: (3 × 3 + 2 × 2 + 1 × 1)
                ' / 6 ≈ 2.333.
                dSum += afData(i - k) * (n - k)
            Next
            af(i) = CSng(dSum / dDen)
        Next
        Return af
    End Function

    Private Shared Function HHV(ByVal afData() As Single, ByVal i As Integer, ByVal n As Integer) As Single
        ' The window is the n values ending at i, bar i included; n = 1 returns afData(i). The
        ' caller keeps i - n + 1 at or above 0.
        Dim f As Single = afData(i)
        For k As Integer = i - n + 1 To i - 1
            If afData(k) > f Then f = afData(k)
        Next
        Return f
    End Function

    Private Shared Function LLV(ByVal afData() As Single, ByVal i As Integer, ByVal n As Integer) As Single
        ' Mirror of HHV: starts at bar i and keeps the smallest value found back to i - n + 1.
        Dim f As Single = afData(i)
        For k As Integer = i - n + 1 To i - 1
            If afData(k) < f Then f = afData(k)
        Next
        Return f
    End Function

    ''' <summary>
    ''' Population standard deviation (divides by n) of the n values ending at i, from the mean of
    ''' squares less the squared mean.
    ''' </summary>
    Private Shared Function StdDevAt(ByVal afData() As Single, ByVal i As Integer, ByVal n As Integer) As Double
        Dim dSum As Double = 0, dSq As Double = 0
        For k As Integer = i - n + 1 To i
            dSum += afData(k)
            dSq += CDbl(afData(k)) * afData(k)
        Next
        ' Example 2, 4, 6: mean 4, mean of squares 56 / 3 ≈ 18.67, variance ≈ 2.67, deviation ≈
        ' 1.63.
        Dim dVar As Double = dSq / n - (dSum / n) ^ 2
        ' Rounding can leave a tiny negative variance on flat data; it is raised to 0 before the
        ' square root.
        If dVar < 0 Then dVar = 0
        Return Math.Sqrt(dVar)
    End Function

    ' Least-squares line over the n bars ending at i: slope and value at bar i.
    Private Shared Sub LinReg(ByVal afData() As Single, ByVal i As Integer, ByVal n As Integer, ByRef dSlope As Double, ByRef dEnd As Double)
        Dim dSx As Double = 0, dSy As Double = 0, dSxy As Double = 0, dSxx As Double = 0
        ' Positions run 0 for the oldest bar of the window to n - 1 for bar i.
        For k As Integer = 0 To n - 1
            Dim y As Double = afData(i - n + 1 + k)
            dSx += k : dSy += y : dSxy += k * y : dSxx += CDbl(k) * k
        Next
        ' Zero only when n = 1; then the slope is 0 and the end value is the bar itself.
        Dim dDen As Double = n * dSxx - dSx * dSx
        dSlope = If(dDen = 0, 0, (n * dSxy - dSx * dSy) / dDen)
        Dim dIntercept As Double = (dSy - dSlope * dSx) / n
        ' Example on 1, 3, 5: slope (3 × 13 - 3 × 9) / 6 = 2, intercept (9 - 6) / 3 = 1, end value
        ' 1 + 2 × 2 = 5.
        dEnd = dIntercept + dSlope * (n - 1)
    End Sub

    Private Shared Function TrueRange(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nFirst As Integer, ByVal nLast As Integer) As Single()
        Dim af(afHigh.Length - 1) As Single
        For i As Integer = nFirst To nLast
            ' The first bar of the span has no previous close, so its true range is just high
            ' minus low.
            If i = nFirst Then
                af(i) = afHigh(i) - afLow(i)
            Else
                ' Example high 10, low 8, previous close 12: 12 - 8 = 4, wider than the bar's own
                ' range of 2.
                af(i) = Math.Max(afHigh(i), afClose(i - 1)) - Math.Min(afLow(i), afClose(i - 1))
            End If
        Next
        Return af
    End Function

    ' Wilder's average true range over n bars from nFirst on; first value at nFirst + n - 1.
    Private Shared Function ATR(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nFirst As Integer, ByVal nLast As Integer, ByVal n As Integer) As Single()
        ' The true range of the span's first bar is part of the seed average, so the first value,
        ' at nFirst + n - 1, includes one plain high-low range.
        Return Wilder(TrueRange(afHigh, afLow, afClose, nFirst, nLast), nFirst, nLast, n)
    End Function

    ''' <summary>
    ''' Applies fn bar by bar with no period; inputs outside the function's domain, such as Acos(2)
    ''' or Log(0), give NaN or infinities that CleanData can zero.
    ''' </summary>
    Private Shared Function Map(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afData() As Single, ByRef afResult() As Single, ByVal fn As Func(Of Double, Double)) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nFirst, nLast) Then Return False
        ' Bars outside the clamped span stay 0.
        ReDim afResult(afData.Length - 1)
        For i As Integer = nFirst To nLast
            afResult(i) = CSng(fn(afData(i)))
        Next
        Return True
    End Function

    Private Shared Function NewOut(ByVal nLength As Integer) As Single()
        ' A length of 0 gives an empty array.
        Return New Single(nLength - 1) {}
    End Function

#End Region

#Region "Averages"

    Public Overrides Function indSimpleMovAvg(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Range enforces a period of at least 1 and at least nPeriods bars from the first index.
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = SMA(afData, nFirst, nLast, nPeriods)
        Return True
    End Function

    Public Overrides Function indExpMovAvg(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The first value is the plain average of the first nPeriods bars, at nFirst + nPeriods -
        ' 1.
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = EMA(afData, nFirst, nLast, nPeriods)
        Return True
    End Function

    Public Overrides Function indWeightedMovAvg(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        ' First value at nFirst + nPeriods - 1; each bar is weighted afresh, so the cost grows
        ' with the period.
        afResult = WMA(afData, nFirst, nLast, nPeriods)
        Return True
    End Function

    Public Overrides Function indTriangularMovingAverage(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        ' The two lengths always add up to nPeriods + 1: 5 gives 3 and 3, 6 gives 3 and 4, so the
        ' first output lands at nFirst + nPeriods - 1.
        Dim n1 As Integer = (nPeriods + 1) \ 2
        Dim n2 As Integer = nPeriods \ 2 + 1
        Dim af1 As Single() = SMA(afData, nFirst, nLast, n1)
        ' With nPeriods bars present this always holds, since the second average needs nPeriods -
        ' n1 + 1 = n2 bars.
        If nLast - (nFirst + n1 - 1) + 1 < n2 Then Return False
        ' The second average starts where the first has its first value, so none of the first's
        ' leading zeros are averaged in.
        afResult = SMA(af1, nFirst + n1 - 1, nLast, n2)
        Return True
    End Function

    Public Overrides Function indZeroLagExponentialMovingAverage(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        ' Lag is half the period rounded down: 5 gives 2; periods 1 and 2 give 0, leaving the data
        ' unchanged.
        Dim nLag As Integer = (nPeriods - 1) \ 2
        ' The exponential average needs nPeriods bars after the lag, so nPeriods + nLag bars in
        ' all, more than Range checked.
        If nLast - (nFirst + nLag) + 1 < nPeriods Then Return False
        Dim afAdj(afData.Length - 1) As Single
        For i As Integer = nFirst + nLag To nLast
            ' Adds back the change over the lag. Example lag 2 on 10, 11, 12: 2 × 12 - 10 = 14.
            afAdj(i) = 2 * afData(i) - afData(i - nLag)
        Next
        ' The average starts at the first adjusted bar, so the zeros before it are not used.
        afResult = EMA(afAdj, nFirst + nLag, nLast, nPeriods)
        Return True
    End Function

    Public Overrides Function indMovingAverageAdaptive(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nFastPeriods As Integer, ByVal nSlowPeriods As Integer, ByVal nEffPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The efficiency window is checked by Range through nEffPeriods + 1 bars, the fast and
        ' slow periods here.
        If nFastPeriods < 1 OrElse nSlowPeriods < 1 Then Return False
        If Not Range(afData, nStart, nEnd, nEffPeriods + 1, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        Dim dFast As Double = 2.0 / (nFastPeriods + 1), dSlow As Double = 2.0 / (nSlowPeriods + 1)
        ' Seeded with the raw value just before the first output, not with an average; the first
        ' output is at nFirst + nEffPeriods.
        Dim dPrev As Double = afData(nFirst + nEffPeriods - 1)
        For i As Integer = nFirst + nEffPeriods To nLast
            Dim dVol As Double = 0
            For k As Integer = i - nEffPeriods + 1 To i
                dVol += Math.Abs(afData(k) - afData(k - 1))
            Next
            ' Efficiency is net change over the window divided by the sum of its one-bar moves, 0
            ' to 1. Example 10, 11, 10, 12: net 2 over moves 1 + 1 + 2 = 4 gives 0.5.
            Dim dER As Double = If(dVol = 0, 0, Math.Abs(afData(i) - afData(i - nEffPeriods)) / dVol)
            ' Example fast 2 and slow 30: alphas 2/3 and 2/31; efficiency 1 gives about 0.444, 0
            ' gives about 0.0042, 0.5 gives about 0.134.
            Dim dSC As Double = (dER * (dFast - dSlow) + dSlow) ^ 2
            dPrev = dPrev + dSC * (afData(i) - dPrev)
            afResult(i) = CSng(dPrev)
        Next
        Return True
    End Function

    Public Overrides Function indMovingAverageEnvelope(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByVal nPeriods As Integer, ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single, ByRef afUpper As Single(), ByRef afLower As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The high series sets the span and length; the low series is only checked for Nothing.
        If afLow Is Nothing OrElse Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afH As Single() = SMA(afHigh, nFirst, nLast, nPeriods)
        Dim afL As Single() = SMA(afLow, nFirst, nLast, nPeriods)
        afUpper = NewOut(afHigh.Length) : afLower = NewOut(afHigh.Length)
        ' Both averages have values from nFirst + nPeriods - 1; each band value is then shifted by
        ' nOffset bars.
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim j As Integer = i + nOffset
            ' Shifted values that land outside the span are dropped. Example offset 2: the value
            ' computed at bar 20 is stored at bar 22; a negative offset moves values back.
            If j >= nFirst AndAlso j <= nLast Then
                ' Example average high 100 with 5 percent above: 105.
                afUpper(j) = afH(i) * (1 + fPctAbove / 100)
                afLower(j) = afL(i) * (1 - fPctBelow / 100)
            End If
        Next
        Return True
    End Function

    Public Overrides Function indPriceEnvelopes(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByVal nPeriods As Integer, ByVal fPercent As Single, ByRef afUpper As Single(), ByRef afLower As Single()) As Boolean
        ' No shift, and the same percent on both sides.
        Return indMovingAverageEnvelope(nStart, nEnd, afHigh, afLow, nPeriods, 0, fPercent, fPercent, afUpper, afLower)
    End Function

    Public Overrides Function indRunningAveragePrice(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        Dim dSum As Double = 0
        ' No period: every bar gets the mean of all values from nFirst to it. Example 2, 4, 9
        ' gives 2, 3, 5.
        For i As Integer = nFirst To nLast
            dSum += afData(i)
            afResult(i) = CSng(dSum / (i - nFirst + 1))
        Next
        Return True
    End Function

#End Region

#Region "Prices"

    Public Overrides Function indTypicalPrice(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The high series sets the span; low and close are only checked for Nothing.
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst To nLast
            ' Example high 12, low 8, close 10: 10.
            afResult(i) = (afHigh(i) + afLow(i) + afClose(i)) / 3
        Next
        Return True
    End Function

    Public Overrides Function indWeightedClose(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst To nLast
            ' The close counts twice. Example high 12, low 8, close 11: 42 / 4 = 10.5.
            afResult(i) = (afHigh(i) + afLow(i) + 2 * afClose(i)) / 4
        Next
        Return True
    End Function

    Public Overrides Function indMedianPrice(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow) OrElse Not Range(afHigh, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst To nLast
            ' Example high 12, low 8: 10.
            afResult(i) = (afHigh(i) + afLow(i)) / 2
        Next
        Return True
    End Function

    Public Overrides Function indTradingRange(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow) OrElse Not Range(afHigh, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst To nLast
            ' Negative whenever a low exceeds its high; nothing here reorders them.
            afResult(i) = afHigh(i) - afLow(i)
        Next
        Return True
    End Function

    ''' <summary>Where the close sits in the bar's range, in percent (0 at the low, 100 at the high).</summary>
    Public Overrides Function indTradingRangeToClose(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst To nLast
            ' Example high 12, low 8, close 11: 75. A bar with high equal to low gives 0 through
            ' Div.
            afResult(i) = 100 * Div(afClose(i) - afLow(i), afHigh(i) - afLow(i))
        Next
        Return True
    End Function

    Public Overrides Function indHighestHigh(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        ' Bars before the first full window keep 0; each bar scans its whole window.
        For i As Integer = nFirst + nPeriods - 1 To nLast
            afResult(i) = HHV(afData, i, nPeriods)
        Next
        Return True
    End Function

    Public Overrides Function indLowestLow(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        ' Mirror of indHighestHigh: the smallest value of the nPeriods values ending at each bar.
        For i As Integer = nFirst + nPeriods - 1 To nLast
            afResult(i) = LLV(afData, i, nPeriods)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Highest value of the last nDaysBack bars (fewer at the start); Nothing on failure.
    ''' </summary>
    Public Overrides Function indMovingMaximum(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nDaysBack As Integer, ByRef afData As Single()) As Single()
        Dim nFirst, nLast As Integer
        ' The second index is named as a count but is clamped like any end index; failure gives
        ' Nothing instead of False.
        If nDaysBack < 1 OrElse Not Range(afData, nStart, nCount, nFirst, nLast) Then Return Nothing
        Dim afResult(afData.Length - 1) As Single
        For i As Integer = nFirst To nLast
            ' The window grows from one bar at nFirst up to nDaysBack. Example 3 days on 5, 2, 7,
            ' 1: 5, 5, 7, 7.
            afResult(i) = HHV(afData, i, Math.Min(nDaysBack, i - nFirst + 1))
        Next
        Return afResult
    End Function

    ''' <summary>
    ''' Lowest value of the last nDaysBack bars (fewer at the start); Nothing on failure.
    ''' </summary>
    Public Overrides Function indMovingMinimum(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nDaysBack As Integer, ByRef afData As Single()) As Single()
        Dim nFirst, nLast As Integer
        If nDaysBack < 1 OrElse Not Range(afData, nStart, nCount, nFirst, nLast) Then Return Nothing
        Dim afResult(afData.Length - 1) As Single
        For i As Integer = nFirst To nLast
            ' Example 3 days on 5, 2, 7, 1: 5, 2, 2, 1.
            afResult(i) = LLV(afData, i, Math.Min(nDaysBack, i - nFirst + 1))
        Next
        Return afResult
    End Function

    Public Overrides Function indDonchianChannels(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByVal nPeriods As Integer, ByVal nOffset As Integer, ByRef afUpper As Single(), ByRef afLower As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow) OrElse Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afUpper = NewOut(afHigh.Length) : afLower = NewOut(afHigh.Length)
        ' The window includes the bar itself, so with offset 0 a bar's high always lies on or
        ' under the upper line; an offset of 1 compares each bar with the n bars before it.
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim j As Integer = i + nOffset
            If j >= nFirst AndAlso j <= nLast Then
                afUpper(j) = HHV(afHigh, i, nPeriods)
                afLower(j) = LLV(afLow, i, nPeriods)
            End If
        Next
        Return True
    End Function

#End Region

#Region "Momentum and oscillators"

    Public Overrides Function indMomentum(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' nPeriods is checked here because Range sees nPeriods + 1, which a period of 0 would
        ' pass.
        If nPeriods < 1 OrElse Not Range(afData, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods To nLast
            ' First value at nFirst + nPeriods. Example 2 periods on 10, 12, 15: 15 - 10 = 5 at
            ' the third bar.
            afResult(i) = afData(i) - afData(i - nPeriods)
        Next
        Return True
    End Function

    Public Overrides Function indPriceRateOfChange(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If nPeriods < 1 OrElse Not Range(afData, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods To nLast
            ' Example 10 to 15: 50. A past value of 0 gives 0.
            afResult(i) = 100 * Div(afData(i) - afData(i - nPeriods), afData(i - nPeriods))
        Next
        Return True
    End Function

    ''' <summary>Wilder's RSI: 100 - 100/(1 + average gain/average loss), Wilder smoothing.</summary>
    Public Overrides Function indRelStrengthIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If nPeriods < 1 OrElse Not Range(afData, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        Dim afUp(afData.Length - 1), afDn(afData.Length - 1) As Single
        ' Bar nFirst has no previous value, so its moves stay 0 and the averages start one bar
        ' later.
        For i As Integer = nFirst + 1 To nLast
            afUp(i) = Math.Max(0, afData(i) - afData(i - 1))
            afDn(i) = Math.Max(0, afData(i - 1) - afData(i))
        Next
        ' Both averages are seeded from nFirst + 1, so their first values, and the first output,
        ' are at nFirst + nPeriods.
        Dim afAU As Single() = Wilder(afUp, nFirst + 1, nLast, nPeriods)
        Dim afAD As Single() = Wilder(afDn, nFirst + 1, nLast, nPeriods)
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods To nLast
            ' 100 × gain / (gain + loss) equals 100 - 100 / (1 + gain/loss). Example gain 2, loss
            ' 1: 66.67. No movement at all gives 50.
            afResult(i) = If(afAU(i) + afAD(i) = 0, 50, 100 * afAU(i) / (afAU(i) + afAD(i)))
        Next
        Return True
    End Function

    ''' <summary>RSI computed on the standard deviation of up and down closes (Dorsey).</summary>
    Public Overrides Function indRelativeVolatilityIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByVal nStdDevPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Enough bars for the first full deviation window plus nPeriods - 1 more for the
        ' averaging. Example deviation 10 and period 14: 23 bars.
        If nStdDevPeriods < 1 OrElse Not Range(afData, nStart, nEnd, nStdDevPeriods + nPeriods - 1, nFirst, nLast) Then Return False
        ' First bar with a full deviation window.
        Dim nFrom As Integer = nFirst + nStdDevPeriods - 1
        Dim afUp(afData.Length - 1), afDn(afData.Length - 1) As Single
        For i As Integer = nFrom To nLast
            Dim fSD As Single = CSng(StdDevAt(afData, i, nStdDevPeriods))
            ' Only the bar's direction decides where its deviation goes; an unchanged value adds
            ' to neither side.
            If i > nFirst AndAlso afData(i) > afData(i - 1) Then afUp(i) = fSD
            If i > nFirst AndAlso afData(i) < afData(i - 1) Then afDn(i) = fSD
        Next
        Dim afAU As Single() = Wilder(afUp, nFrom, nLast, nPeriods)
        Dim afAD As Single() = Wilder(afDn, nFrom, nLast, nPeriods)
        afResult = NewOut(afData.Length)
        ' The averages are seeded from nFrom, so the first output is at nFrom + nPeriods - 1, the
        ' last bar Range guaranteed.
        For i As Integer = nFrom + nPeriods - 1 To nLast
            afResult(i) = If(afAU(i) + afAD(i) = 0, 50, 100 * afAU(i) / (afAU(i) + afAD(i)))
        Next
        Return True
    End Function

    Public Overrides Function indChandeMomentumOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The period comes before the data in this signature; nPeriods + 1 bars supply nPeriods
        ' one-bar changes.
        If nPeriods < 1 OrElse Not Range(afData, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods To nLast
            Dim dUp As Double = 0, dDn As Double = 0
            For k As Integer = i - nPeriods + 1 To i
                Dim d As Double = afData(k) - afData(k - 1)
                ' Up moves add to one sum and down moves to the other as positive numbers; an
                ' unchanged bar adds 0.
                If d > 0 Then dUp += d Else dDn -= d
            Next
            ' Ranges from -100 to 100. Example ups 3, downs 1: 100 × 2 / 4 = 50.
            afResult(i) = 100 * Div(dUp - dDn, dUp + dDn)
        Next
        Return True
    End Function

    ''' <summary>Williams %R: -100 × (highest high - close)/(highest high - lowest low) over nPeriods.</summary>
    Public Overrides Function indWillR(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim fHH As Single = HHV(afHigh, i, nPeriods), fLL As Single = LLV(afLow, i, nPeriods)
            ' Ranges from 0 down to -100. Example highest 20, lowest 10, close 18: -20.
            afResult(i) = -100 * Div(fHH - afClose(i), fHH - fLL)
        Next
        Return True
    End Function

    ''' <summary>%K (slowed by an SMA of nPeriodKslow) into the first output, %D (SMA of %K) into the second.</summary>
    Public Overrides Function indStochastic(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriodK As Integer, ByVal nPeriodKslow As Integer, ByVal nPeriodD As Integer, ByRef afK As Single(), ByRef afD As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The slowing and signal periods are checked here; the %K period enters only through the
        ' total bar count.
        If nPeriodKslow < 1 OrElse nPeriodD < 1 Then Return False
        ' Enough bars for the raw window, the slowing and the signal. Example 14, 3, 3: 18 bars.
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriodK + nPeriodKslow + nPeriodD - 2, nFirst, nLast) Then Return False
        Dim afRaw(afHigh.Length - 1) As Single
        ' Raw %K starts with the first full high/low window, at nFirst + nPeriodK - 1. Example
        ' highest 20, lowest 10, close 18: 80.
        For i As Integer = nFirst + nPeriodK - 1 To nLast
            Dim fHH As Single = HHV(afHigh, i, nPeriodK), fLL As Single = LLV(afLow, i, nPeriodK)
            afRaw(i) = 100 * Div(afClose(i) - fLL, fHH - fLL)
        Next
        ' Averaging starts at the first raw value, so its leading zeros are left out; a slowing of
        ' 1 leaves raw %K unchanged.
        afK = SMA(afRaw, nFirst + nPeriodK - 1, nLast, nPeriodKslow)
        ' %D starts at the first slowed %K. With 14, 3, 3: raw from bar 13, %K from 15, %D from
        ' 17.
        afD = SMA(afK, nFirst + nPeriodK + nPeriodKslow - 2, nLast, nPeriodD)
        Return True
    End Function

    Public Overrides Function indCCI(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afTP As Single() = Nothing
        ' Checks that low and close are present and the span is not empty before the period is
        ' checked.
        If Not indTypicalPrice(nStart, nEnd, afHigh, afLow, afClose, afTP) Then Return False
        If Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afMA As Single() = SMA(afTP, nFirst, nLast, nPeriods)
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim dDev As Double = 0
            ' Mean absolute deviation is measured against the current bar's average, not each
            ' bar's own.
            For k As Integer = i - nPeriods + 1 To i
                dDev += Math.Abs(afTP(k) - afMA(i))
            Next
            ' Example typical price 110, average 100, mean deviation 10: 10 / 0.15 ≈ 66.67. Zero
            ' deviation gives 0 through Div.
            afResult(i) = Div(afTP(i) - afMA(i), 0.015 * dDev / nPeriods)
        Next
        Return True
    End Function

    Public Overrides Function indMACD(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Enough bars for the longer of the two periods; the order is not sorted, so swapping the
        ' periods flips the sign.
        If nPeriods1 < 1 OrElse nPeriods2 < 1 OrElse Not Range(afData, nStart, nEnd, Math.Max(nPeriods1, nPeriods2), nFirst, nLast) Then Return False
        Dim af1 As Single() = EMA(afData, nFirst, nLast, nPeriods1), af2 As Single() = EMA(afData, nFirst, nLast, nPeriods2)
        afResult = NewOut(afData.Length)
        ' Output starts where the longer average has its first value. Example averages 105 and
        ' 103: 2.
        For i As Integer = nFirst + Math.Max(nPeriods1, nPeriods2) - 1 To nLast
            afResult(i) = af1(i) - af2(i)
        Next
        Return True
    End Function

    ''' <summary>MACD minus its signal line (EMA of the MACD over nPeriods3).</summary>
    Public Overrides Function indMACDHistogram(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afMACD As Single() = Nothing
        ' indMACD checks both periods and the span.
        If Not indMACD(nStart, nEnd, afData, nPeriods1, nPeriods2, afMACD) Then Return False
        ' Only re-derives the span that indMACD already accepted.
        Range(afData, nStart, nEnd, nFirst, nLast)
        Dim nFrom As Integer = nFirst + Math.Max(nPeriods1, nPeriods2) - 1
        ' The signal needs nPeriods3 bars of MACD. Example 12, 26, 9: MACD from bar 25, signal
        ' from 33, so 34 bars.
        If nPeriods3 < 1 OrElse nLast - nFrom + 1 < nPeriods3 Then Return False
        ' The signal average starts at the first MACD value, so MACD's leading zeros are left out.
        Dim afSig As Single() = EMA(afMACD, nFrom, nLast, nPeriods3)
        afResult = NewOut(afData.Length)
        For i As Integer = nFrom + nPeriods3 - 1 To nLast
            afResult(i) = afMACD(i) - afSig(i)
        Next
        Return True
    End Function

    Public Overrides Function indPriceOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If nPeriods1 < 1 OrElse nPeriods2 < 1 OrElse Not Range(afData, nStart, nEnd, Math.Max(nPeriods1, nPeriods2), nFirst, nLast) Then Return False
        ' The same shape as indMACD with simple averages; the result is a difference in price
        ' units, not a percent.
        Dim af1 As Single() = SMA(afData, nFirst, nLast, nPeriods1), af2 As Single() = SMA(afData, nFirst, nLast, nPeriods2)
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + Math.Max(nPeriods1, nPeriods2) - 1 To nLast
            afResult(i) = af1(i) - af2(i)
        Next
        Return True
    End Function

    Public Overrides Function indDetrendedPriceOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afMA As Single() = SMA(afData, nFirst, nLast, nPeriods)
        ' Example 20 periods: a shift of 11, so the first output is at bar 19 + 11 = 30.
        Dim nShift As Integer = nPeriods \ 2 + 1
        afResult = NewOut(afData.Length)
        ' Range only requires nPeriods bars; with fewer than nPeriods + nShift the loop does
        ' nothing and the output is all zeros while True is still returned.
        For i As Integer = nFirst + nPeriods - 1 + nShift To nLast
            afResult(i) = afData(i) - afMA(i - nShift)
        Next
        Return True
    End Function

    ''' <summary>One-bar percent change of the triple EMA.</summary>
    Public Overrides Function indTrix(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Each of the three averages starts where the previous one has its first value, n - 1 bars
        ' later. Period 0 asks for -1 bars, which Range rejects.
        If Not Range(afData, nStart, nEnd, 3 * nPeriods - 1, nFirst, nLast) Then Return False
        Dim afE As Single() = TripleEMA(afData, nFirst, nLast, nPeriods)
        afResult = NewOut(afData.Length)
        ' The triple average first has a value at nFirst + 3n - 3; the change needs one more bar.
        ' Example 5 periods: output from bar 13, 14 bars needed.
        For i As Integer = nFirst + 3 * nPeriods - 2 To nLast
            ' A previous average of 0 gives 0 through Div.
            afResult(i) = 100 * Div(afE(i) - afE(i - 1), afE(i - 1))
        Next
        Return True
    End Function

    Private Shared Function TripleEMA(ByVal afData() As Single, ByVal nFirst As Integer, ByVal nLast As Integer, ByVal n As Integer) As Single()
        Dim af1 As Single() = EMA(afData, nFirst, nLast, n)
        ' Starts at the first value of the single average, so its leading zeros are not averaged
        ' in.
        Dim af2 As Single() = EMA(af1, nFirst + n - 1, nLast, n)
        ' Starts at the first value of the double average, nFirst + 2n - 2.
        Return EMA(af2, nFirst + 2 * n - 2, nLast, n)
    End Function

    ''' <summary>One-bar change of the triple EMA.</summary>
    Public Overrides Function indTrixMomentum(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, 3 * nPeriods - 1, nFirst, nLast) Then Return False
        Dim afE As Single() = TripleEMA(afData, nFirst, nLast, nPeriods)
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + 3 * nPeriods - 2 To nLast
            ' The change in price units rather than a percent; first output at nFirst + 3n - 2.
            afResult(i) = afE(i) - afE(i - 1)
        Next
        Return True
    End Function

    ''' <summary>Weighted average (4:2:1) of buying pressure over true range on three periods.</summary>
    Public Overrides Function indUltimateOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim nMax As Integer = Math.Max(nPeriods1, Math.Max(nPeriods2, nPeriods3))
        ' Any period below 1 fails; the weights follow argument position, 4 for nPeriods1 and 1
        ' for nPeriods3, whichever is shortest.
        If Math.Min(nPeriods1, Math.Min(nPeriods2, nPeriods3)) < 1 Then Return False
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nMax + 1, nFirst, nLast) Then Return False
        Dim afBP(afHigh.Length - 1), afTR(afHigh.Length - 1) As Single
        ' Bar nFirst has no previous close, so its pressure and range stay 0 and the windows begin
        ' at nFirst + 1.
        For i As Integer = nFirst + 1 To nLast
            ' The lower of this low and the previous close serves as the bar's floor for both
            ' buying pressure and true range.
            Dim fLow As Single = Math.Min(afLow(i), afClose(i - 1))
            afBP(i) = afClose(i) - fLow
            afTR(i) = Math.Max(afHigh(i), afClose(i - 1)) - fLow
        Next
        afResult = NewOut(afHigh.Length)
        ' The longest window needs nMax bars from nFirst + 1, so output starts at nFirst + nMax.
        For i As Integer = nFirst + nMax To nLast
            Dim d1 As Double = Ratio(afBP, afTR, i, nPeriods1), d2 As Double = Ratio(afBP, afTR, i, nPeriods2), d3 As Double = Ratio(afBP, afTR, i, nPeriods3)
            ' Example ratios 0.6, 0.5, 0.4: (2.4 + 1 + 0.4) / 7 ≈ 0.543, so about 54.3.
            afResult(i) = CSng(100 * (4 * d1 + 2 * d2 + d3) / 7)
        Next
        Return True
    End Function

    Private Shared Function Ratio(ByVal afNum() As Single, ByVal afDen() As Single, ByVal i As Integer, ByVal n As Integer) As Double
        Dim dNum As Double = 0, dDen As Double = 0
        ' Sums both series over the n bars ending at i and divides once; a zero range sum gives 0.
        For k As Integer = i - n + 1 To i
            dNum += afNum(k) : dDen += afDen(k)
        Next
        Return If(dDen = 0, 0, dNum / dDen)
    End Function

    ''' <summary>Oscillator 100 × (data - forecast)/data, and its SMA over nPeriods2 as trigger.</summary>
    Public Overrides Function indForecastOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afData As Single(), ByRef afOsc As Single(), ByRef afTrigger As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afTSF As Single() = Nothing
        ' nPeriods1 is checked by the forecast, which needs at least 2 periods.
        If nPeriods2 < 1 OrElse Not indTimeSeriesForecast(nStart, nEnd, nPeriods1, afData, afTSF) Then Return False
        ' Only re-derives the span that the forecast already accepted.
        Range(afData, nStart, nEnd, nFirst, nLast)
        afOsc = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods1 To nLast
            ' Uses the forecast made one bar earlier, so each bar is compared with what the line
            ' predicted for it. Example value 102, forecast 100: about 1.96.
            afOsc(i) = 100 * Div(afData(i) - afTSF(i - 1), afData(i))
        Next
        ' With too few oscillator bars the trigger is all zeros, but True is still returned.
        If nLast - (nFirst + nPeriods1) + 1 >= nPeriods2 Then
            ' The trigger averages from the first oscillator value, so its leading zeros are left
            ' out.
            afTrigger = SMA(afOsc, nFirst + nPeriods1, nLast, nPeriods2)
        Else
            afTrigger = NewOut(afData.Length)
        End If
        Return True
    End Function

    ''' <summary>Percent of the last nPeriods2 closes above the SMA of nPeriods1.</summary>
    Public Overrides Function indTrendIntensityIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Enough bars for the average plus nPeriods2 - 1 more to collect deviations.
        If nPeriods1 < 1 OrElse nPeriods2 < 1 OrElse Not Range(afData, nStart, nEnd, nPeriods1 + nPeriods2 - 1, nFirst, nLast) Then Return False
        Dim afMA As Single() = SMA(afData, nFirst, nLast, nPeriods1)
        afResult = NewOut(afData.Length)
        ' First output where nPeriods2 bars of the average exist: nFirst + nPeriods1 + nPeriods2 -
        ' 2.
        For i As Integer = nFirst + nPeriods1 + nPeriods2 - 2 To nLast
            Dim dPos As Double = 0, dNeg As Double = 0
            For k As Integer = i - nPeriods2 + 1 To i
                Dim d As Double = afData(k) - afMA(k)
                ' Deviations are weighted by size, not counted. Example +3, -1, +2: 5 of 6 gives
                ' about 83.3.
                If d > 0 Then dPos += d Else dNeg -= d
            Next
            afResult(i) = 100 * Div(dPos, dPos + dNeg)
        Next
        Return True
    End Function

    ''' <summary>Linear regression (over nMovAvgPeriods) of the RVI.</summary>
    Public Overrides Function indInertia(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByVal nRVIPeriods As Integer, ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow) OrElse Not Range(afHigh, nStart, nEnd, nFirst, nLast) Then Return False
        Dim afMid As Single() = Nothing, afRVI As Single() = Nothing
        ' Its checks were already passed, so its result is not tested.
        indMedianPrice(nStart, nEnd, afHigh, afLow, afMid)
        ' nRVIPeriods is the averaging period and nStdDevs the deviation window of the volatility
        ' index.
        If Not indRelativeVolatilityIndex(nStart, nEnd, afMid, nRVIPeriods, nStdDevs, afRVI) Then Return False
        ' First bar with a volatility value: the deviation window ends at nFirst + nStdDevs - 1,
        ' then nRVIPeriods - 1 more.
        Dim nFrom As Integer = nFirst + nStdDevs + nRVIPeriods - 2
        If nMovAvgPeriods < 1 OrElse nLast - nFrom + 1 < nMovAvgPeriods Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFrom + nMovAvgPeriods - 1 To nLast
            Dim dSlope, dEnd As Double
            ' Takes the fitted end value of the line through the last nMovAvgPeriods volatility
            ' values.
            LinReg(afRVI, i, nMovAvgPeriods, dSlope, dEnd)
            afResult(i) = CSng(dEnd)
        Next
        Return True
    End Function

    ''' <summary>(close - open)/(high - low), averaged over nPeriods.</summary>
    Public Overrides Function indBalanceOfPower(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afOpen As Single(), ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The open series sets the span; high, low and close are only checked for Nothing.
        If Not AllSet(afHigh, afLow, afClose) OrElse Not Range(afOpen, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afRaw(afOpen.Length - 1) As Single
        For i As Integer = nFirst To nLast
            ' Example open 10, close 12, high 13, low 9: 0.5. A bar with high equal to low gives
            ' 0.
            afRaw(i) = Div(afClose(i) - afOpen(i), afHigh(i) - afLow(i))
        Next
        afResult = SMA(afRaw, nFirst, nLast, nPeriods)
        Return True
    End Function

    Public Overrides Function indBullPower(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        ' Distance of the high above the close's exponential average.
        Return PowerAgainstEMA(nStart, nEnd, afHigh, afClose, nPeriods, afResult)
    End Function

    Public Overrides Function indBearPower(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        ' Distance of the low from the close's exponential average, usually negative.
        Return PowerAgainstEMA(nStart, nEnd, afLow, afClose, nPeriods, afResult)
    End Function

    Private Shared Function PowerAgainstEMA(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afPrice() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afResult() As Single) As Boolean
        Dim nFirst, nLast As Integer
        ' The close series sets the span and length; the price series is only checked for Nothing.
        If Not AllSet(afPrice) OrElse Not Range(afClose, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afE As Single() = EMA(afClose, nFirst, nLast, nPeriods)
        afResult = NewOut(afClose.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            afResult(i) = afPrice(i) - afE(i)
        Next
        Return True
    End Function

    ''' <summary>Sum over nPeriods2 of EMA(H-L, nPeriods1)/EMA(EMA(H-L)).</summary>
    Public Overrides Function indMassIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Enough bars for the double average plus nPeriods2 - 1 more to sum ratios. Example 9 and
        ' 25: 41 bars.
        If nPeriods1 < 1 OrElse nPeriods2 < 1 OrElse Not AllSet(afLow) OrElse Not Range(afHigh, nStart, nEnd, 2 * nPeriods1 + nPeriods2 - 2, nFirst, nLast) Then Return False
        Dim afR As Single() = Nothing
        ' Its checks were already passed, so its result is not tested.
        indTradingRange(nStart, nEnd, afHigh, afLow, afR)
        Dim af1 As Single() = EMA(afR, nFirst, nLast, nPeriods1)
        ' The second average starts at the first value of the first, so its first value is at
        ' nFirst + 2 × nPeriods1 - 2.
        Dim af2 As Single() = EMA(af1, nFirst + nPeriods1 - 1, nLast, nPeriods1)
        Dim nFrom As Integer = nFirst + 2 * nPeriods1 - 2
        afResult = NewOut(afHigh.Length)
        ' Example 9 and 25: ratios from bar 16, output from bar 40.
        For i As Integer = nFrom + nPeriods2 - 1 To nLast
            Dim dSum As Double = 0
            For k As Integer = i - nPeriods2 + 1 To i
                ' With a constant bar range both averages equal it, every ratio is 1 and the sum
                ' is nPeriods2.
                dSum += Div(af1(k), af2(k))
            Next
            afResult(i) = CSng(dSum)
        Next
        Return True
    End Function

    ''' <summary>Aroon up/down: 100 × (n - bars since the n-bar high/low)/n; the oscillator is up - down.</summary>
    Public Overrides Function indAroonOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afUp As Single(), ByRef afDown As Single(), ByRef afOscillator As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' nPeriods + 1 bars give a look-back from i - nPeriods to i, so the extreme can be up to
        ' nPeriods bars old.
        If nPeriods < 1 OrElse Not Range(afData, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        afUp = NewOut(afData.Length) : afDown = NewOut(afData.Length) : afOscillator = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods To nLast
            Dim nHi As Integer = i, nLo As Integer = i
            For k As Integer = i - nPeriods To i
                ' Greater-or-equal, so among equal values the latest bar counts as the extreme.
                If afData(k) >= afData(nHi) Then nHi = k
                If afData(k) <= afData(nLo) Then nLo = k
            Next
            ' Example 25 periods with the high 5 bars back: 80. A high on the current bar gives
            ' 100, one nPeriods back gives 0.
            afUp(i) = CSng(100.0 * (nPeriods - (i - nHi)) / nPeriods)
            afDown(i) = CSng(100.0 * (nPeriods - (i - nLo)) / nPeriods)
            afOscillator(i) = afUp(i) - afDown(i)
        Next
        Return True
    End Function

    Public Overrides Function indMACrossOverCount(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByVal nLookBack As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The average period is checked by Range; the look-back here.
        If nLookBack < 1 OrElse Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afMA As Single() = SMA(afData, nFirst, nLast, nPeriods)
        Dim nFrom As Integer = nFirst + nPeriods - 1
        afResult = NewOut(afData.Length)
        ' A crossing compares a bar with the one before, so counting starts one bar after the
        ' first average value.
        For i As Integer = nFrom + 1 To nLast
            Dim nCount As Integer = 0
            For k As Integer = Math.Max(nFrom + 1, i - nLookBack + 1) To i
                ' A crossing is a change of side of the average; a bar lying exactly on it is not
                ' counted, while moving off the average counts.
                If Math.Sign(afData(k) - afMA(k)) <> Math.Sign(afData(k - 1) - afMA(k - 1)) AndAlso afData(k) <> afMA(k) Then nCount += 1
            Next
            ' Example signs +, +, -, + in the look-back: 2 crossings.
            afResult(i) = nCount
        Next
        Return True
    End Function

#End Region

#Region "Trend"

    ''' <summary>Outputs: ADX, ADXR, +DI, -DI (Wilder).</summary>
    Public Overrides Function indADX(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afADX As Single(), ByRef afADXR As Single(), ByRef afPlusDI As Single(), ByRef afMinusDI As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' 2n bars are just enough for the first ADX value; a period of 0 is rejected by Range.
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, 2 * nPeriods, nFirst, nLast) Then Return False
        DirectionalIndex(afHigh, afLow, afClose, nFirst, nLast, nPeriods, afPlusDI, afMinusDI)
        Dim afDX(afHigh.Length - 1) As Single
        For i As Integer = nFirst + nPeriods To nLast
            ' Example +DI 30, -DI 10: 100 × 20 / 40 = 50. Both at 0 gives 0.
            afDX(i) = 100 * Div(Math.Abs(afPlusDI(i) - afMinusDI(i)), afPlusDI(i) + afMinusDI(i))
        Next
        ' Seeded from the first DX bar, nFirst + n, so the first ADX is at nFirst + 2n - 1.
        ' Example 14: DI from 14, ADX from 27.
        afADX = Wilder(afDX, nFirst + nPeriods, nLast, nPeriods)
        afADXR = NewOut(afHigh.Length)
        ' Averages the ADX now and n bars ago, so it starts at nFirst + 3n - 1 (bar 41 for 14);
        ' with only 2n bars it stays all zeros.
        For i As Integer = nFirst + 3 * nPeriods - 1 To nLast
            afADXR(i) = (afADX(i) + afADX(i - nPeriods)) / 2
        Next
        Return True
    End Function

    Private Shared Sub DirectionalIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nFirst As Integer, ByVal nLast As Integer, ByVal n As Integer, ByRef afPlus() As Single, ByRef afMinus() As Single)
        ' The true range of bar nFirst is left out of the averaging below, which starts one bar
        ' later.
        Dim afTR As Single() = TrueRange(afHigh, afLow, afClose, nFirst, nLast)
        Dim afP(afHigh.Length - 1), afM(afHigh.Length - 1) As Single
        For i As Integer = nFirst + 1 To nLast
            Dim dUp As Single = afHigh(i) - afHigh(i - 1), dDn As Single = afLow(i - 1) - afLow(i)
            ' Only the larger of the two moves counts, and only when positive; equal moves count
            ' for neither. Example high 12 to 14 and low 9 to 8: +DM 2, -DM 0.
            If dUp > dDn AndAlso dUp > 0 Then afP(i) = dUp
            If dDn > dUp AndAlso dDn > 0 Then afM(i) = dDn
        Next
        ' All three averages are seeded from nFirst + 1, so the first DI values are at nFirst + n.
        Dim afATR As Single() = Wilder(afTR, nFirst + 1, nLast, n)
        Dim afSP As Single() = Wilder(afP, nFirst + 1, nLast, n), afSM As Single() = Wilder(afM, nFirst + 1, nLast, n)
        afPlus = NewOut(afHigh.Length) : afMinus = NewOut(afHigh.Length)
        For i As Integer = nFirst + n To nLast
            afPlus(i) = 100 * Div(afSP(i), afATR(i))
            afMinus(i) = 100 * Div(afSM(i), afATR(i))
        Next
    End Sub

    Public Overrides Function indDirectionalIndexPlus(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afMinus As Single() = Nothing
        ' nPeriods + 1 bars give n directional moves; the period is checked here because a period
        ' of 0 would still ask for one bar.
        If nPeriods < 1 OrElse Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        ' Both sides are always computed; the minus side is discarded.
        DirectionalIndex(afHigh, afLow, afClose, nFirst, nLast, nPeriods, afResult, afMinus)
        Return True
    End Function

    Public Overrides Function indDirectionalIndexMinus(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afPlus As Single() = Nothing
        If nPeriods < 1 OrElse Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        ' Both sides are always computed; the plus side is discarded.
        DirectionalIndex(afHigh, afLow, afClose, nFirst, nLast, nPeriods, afPlus, afResult)
        Return True
    End Function

    ''' <summary>Parabolic SAR with acceleration step fSARStep up to fSARMax.</summary>
    Public Overrides Function indParabolicSAR(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal fSARStep As Single, ByVal fSARMax As Single, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Two bars are needed to pick the starting direction; bar nFirst itself stays 0.
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, 2, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        ' A rising or unchanged second close starts long; the stop begins at the first bar's low
        ' (long) or high (short).
        Dim bLong As Boolean = afClose(nFirst + 1) >= afClose(nFirst)
        Dim dSAR As Double = If(bLong, afLow(nFirst), afHigh(nFirst))
        Dim dEP As Double = If(bLong, afHigh(nFirst), afLow(nFirst))
        Dim dAF As Double = fSARStep
        For i As Integer = nFirst + 1 To nLast
            ' Moves the stop toward the extreme by the acceleration. Example stop 100, extreme
            ' 110, acceleration 0.02: 100.2.
            dSAR = dSAR + dAF * (dEP - dSAR)
            If bLong Then
                ' Long stops may not rise above the lows of the two previous bars; at the second
                ' bar the earlier one is the first bar again.
                dSAR = Math.Min(dSAR, Math.Min(afLow(i - 1), afLow(Math.Max(nFirst, i - 2))))
                If afLow(i) < dSAR Then
                    ' A low through the stop reverses: the stop jumps to the last extreme, the
                    ' extreme becomes this low and the acceleration resets.
                    bLong = False : dSAR = dEP : dEP = afLow(i) : dAF = fSARStep
                ElseIf afHigh(i) > dEP Then
                    ' A new high raises the acceleration by one step, up to fSARMax.
                    dEP = afHigh(i) : dAF = Math.Min(dAF + fSARStep, fSARMax)
                End If
            Else
                ' Mirror for short: the stop may not fall below the highs of the two previous
                ' bars.
                dSAR = Math.Max(dSAR, Math.Max(afHigh(i - 1), afHigh(Math.Max(nFirst, i - 2))))
                If afHigh(i) > dSAR Then
                    bLong = True : dSAR = dEP : dEP = afHigh(i) : dAF = fSARStep
                ElseIf afLow(i) < dEP Then
                    dEP = afLow(i) : dAF = Math.Min(dAF + fSARStep, fSARMax)
                End If
            End If
            afResult(i) = CSng(dSAR)
        Next
        Return True
    End Function

    ''' <summary>|HHV - LLV| over n divided by the sum of absolute one-bar changes.</summary>
    Public Overrides Function indVerticalHorizontalFilter(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' nPeriods + 1 bars supply nPeriods one-bar changes; a period of 0 is checked here.
        If nPeriods < 1 OrElse Not Range(afData, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods To nLast
            Dim dSum As Double = 0
            For k As Integer = i - nPeriods + 1 To i
                dSum += Math.Abs(afData(k) - afData(k - 1))
            Next
            ' The range covers the nPeriods values ending at i, while the changes reach back to i
            ' - nPeriods. Example 10, 12, 11, 13 with 3: range 2 over moves 5 gives 0.4.
            afResult(i) = Div(HHV(afData, i, nPeriods) - LLV(afData, i, nPeriods), dSum)
        Next
        Return True
    End Function

    Public Overrides Function indChoppiness(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Period 1 would divide by log10(1) = 0, so at least 2 is required.
        If nPeriods < 2 OrElse Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        ' The span's first true range is high minus low, as it has no previous close.
        Dim afTR As Single() = TrueRange(afHigh, afLow, afClose, nFirst, nLast)
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim dSum As Double = 0
            For k As Integer = i - nPeriods + 1 To i
                dSum += afTR(k)
            Next
            Dim dRange As Double = HHV(afHigh, i, nPeriods) - LLV(afLow, i, nPeriods)
            ' Example 10 periods, true range sum 30, high-low range 10: 100 × log10(3) / 1 ≈ 47.7.
            ' A zero range or sum leaves 0.
            If dRange > 0 AndAlso dSum > 0 Then afResult(i) = CSng(100 * Math.Log10(dSum / dRange) / Math.Log10(nPeriods))
        Next
        Return True
    End Function

    Public Overrides Function indLinearRegressionCurve(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        ' The fitted value at each bar, the end of the line through its window.
        Return Regression(nStart, nEnd, afData, nPeriods, afResult, 0)
    End Function

    Public Overrides Function indLinearRegressionLine(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        ' Gives the same fitted end values as indLinearRegressionCurve.
        Return Regression(nStart, nEnd, afData, nPeriods, afResult, 0)
    End Function

    ' nMode 0: value of the fitted line at the bar; 1: its slope; 2: forecast one bar ahead.
    Private Shared Function Regression(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afData() As Single, ByVal nPeriods As Integer, ByRef afResult() As Single, ByVal nMode As Integer) As Boolean
        Dim nFirst, nLast As Integer
        ' A single-point fit has no slope, so at least 2 periods are required.
        If nPeriods < 2 OrElse Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim dSlope, dEnd As Double
            LinReg(afData, i, nPeriods, dSlope, dEnd)
            ' Example 1, 3, 5 over 3 bars: mode 0 gives 5, mode 1 gives 2, mode 2 gives 7.
            afResult(i) = CSng(If(nMode = 0, dEnd, If(nMode = 1, dSlope, dEnd + dSlope)))
        Next
        Return True
    End Function

    ''' <summary>Slope of the rolling regression into the first output; the second gets the same values.</summary>
    Public Overrides Function indLinearRegressionSlope(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afData As Single(), ByRef afSlope As Single(), ByRef afOutputData As Single()) As Boolean
        If Not Regression(nStart, nEnd, afData, nPeriods, afSlope, 1) Then Return False
        ' The second output is a separate array with the same values, so changing one leaves the
        ' other intact.
        afOutputData = CType(afSlope.Clone(), Single())
        Return True
    End Function

    ''' <summary>Regression slope's SMA over nMAPeriods1 minus its SMA over nMAPeriods2.</summary>
    Public Overrides Function indLinearRegressionSlopeHistogram(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afSlope As Single() = Nothing
        If nMAPeriods1 < 1 OrElse nMAPeriods2 < 1 OrElse Not Regression(nStart, nEnd, afData, nPeriods, afSlope, 1) Then Return False
        ' Only re-derives the span that Regression already accepted.
        Range(afData, nStart, nEnd, nFirst, nLast)
        Dim nFrom As Integer = nFirst + nPeriods - 1
        Dim nMax As Integer = Math.Max(nMAPeriods1, nMAPeriods2)
        ' Both averages of the slope need nMax bars from the first slope value at nFrom.
        If nLast - nFrom + 1 < nMax Then Return False
        Dim af1 As Single() = SMA(afSlope, nFrom, nLast, nMAPeriods1), af2 As Single() = SMA(afSlope, nFrom, nLast, nMAPeriods2)
        afResult = NewOut(afData.Length)
        For i As Integer = nFrom + nMax - 1 To nLast
            afResult(i) = af1(i) - af2(i)
        Next
        Return True
    End Function

    ''' <summary>Time series forecast: the regression line over nPeriods projected one bar ahead.</summary>
    Public Overrides Function indTimeSeriesForecast(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        ' Mode 2: the fitted end value plus one slope, the line's value one bar ahead.
        Return Regression(nStart, nEnd, afData, nPeriods, afResult, 2)
    End Function

    ''' <summary>Position of the close in the nPeriods1 channel (percent, 0 low … 100 high), SMA over nPeriods2.</summary>
    Public Overrides Function indTradingChannelIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Enough bars for the channel window plus nPeriods2 - 1 more for averaging.
        If nPeriods1 < 1 OrElse nPeriods2 < 1 OrElse Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriods1 + nPeriods2 - 1, nFirst, nLast) Then Return False
        Dim afRaw(afHigh.Length - 1) As Single
        For i As Integer = nFirst + nPeriods1 - 1 To nLast
            Dim fHH As Single = HHV(afHigh, i, nPeriods1), fLL As Single = LLV(afLow, i, nPeriods1)
            ' Example highest 20, lowest 10, close 13: 30. A flat channel gives 0.
            afRaw(i) = 100 * Div(afClose(i) - fLL, fHH - fLL)
        Next
        ' Averaging starts at the first raw value, so the first output is at nFirst + nPeriods1 +
        ' nPeriods2 - 2.
        afResult = SMA(afRaw, nFirst + nPeriods1 - 1, nLast, nPeriods2)
        Return True
    End Function

#End Region

#Region "Volatility"

    Public Overrides Function indStdDev(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            ' Population deviation of the nPeriods values ending at each bar.
            afResult(i) = CSng(StdDevAt(afData, i, nPeriods))
        Next
        Return True
    End Function

    ''' <summary>Annualised (252 bars) standard deviation of 20-bar log returns, as a fraction.</summary>
    Public Overrides Function indHistoricalVolatility(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Const PERIODS As Integer = 20
        Dim nFirst, nLast As Integer
        ' 21 prices give the 20 returns of the first window.
        If Not Range(afData, nStart, nEnd, PERIODS + 1, nFirst, nLast) Then Return False
        Dim afRet(afData.Length - 1) As Single
        For i As Integer = nFirst + 1 To nLast
            ' Only pairs of positive prices give a log return; others leave 0 in the window.
            If afData(i) > 0 AndAlso afData(i - 1) > 0 Then afRet(i) = CSng(Math.Log(afData(i) / afData(i - 1)))
        Next
        afResult = NewOut(afData.Length)
        ' Returns start at nFirst + 1, so the first full window of 20 ends at nFirst + 20.
        For i As Integer = nFirst + PERIODS To nLast
            ' Example daily deviation 0.01: 0.01 × √252 ≈ 0.159.
            afResult(i) = CSng(StdDevAt(afRet, i, PERIODS) * Math.Sqrt(252))
        Next
        Return True
    End Function

    ''' <summary>Outputs: upper, middle (SMA), bandwidth (upper - lower)/middle, lower.</summary>
    Public Overrides Function indBollingerBands(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods As Integer, ByVal fDeviations As Single, ByRef afUpper As Single(), ByRef afMiddle As Single(), ByRef afBandWidth As Single(), ByRef afLower As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afMiddle = SMA(afData, nFirst, nLast, nPeriods)
        afUpper = NewOut(afData.Length) : afLower = NewOut(afData.Length) : afBandWidth = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            ' Population deviation scaled by fDeviations. Example average 100, deviation 2, 2
            ' deviations: 104 and 96.
            Dim fDev As Single = CSng(fDeviations * StdDevAt(afData, i, nPeriods))
            afUpper(i) = afMiddle(i) + fDev
            afLower(i) = afMiddle(i) - fDev
            ' Width over the middle: 8 / 100 = 0.08 in the example; a middle of 0 gives 0.
            afBandWidth(i) = Div(afUpper(i) - afLower(i), afMiddle(i))
        Next
        Return True
    End Function

    ''' <summary>Outputs: lower, middle, upper. Middle = SMA(regression value, smoothing); bands ± 2 standard errors.</summary>
    Public Overrides Function indStandardErrorBands(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer, ByRef afLower As Single(), ByRef afMiddle As Single(), ByRef afUpper As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The error divides by nLRPeriods - 2, so at least 3 periods are required; enough bars for
        ' the fit plus the smoothing.
        If nLRPeriods < 3 OrElse nSmoothingPeriods < 1 OrElse Not Range(afData, nStart, nEnd, nLRPeriods + nSmoothingPeriods - 1, nFirst, nLast) Then Return False
        Dim afReg(afData.Length - 1), afErr(afData.Length - 1) As Single
        For i As Integer = nFirst + nLRPeriods - 1 To nLast
            Dim dSlope, dEnd As Double
            LinReg(afData, i, nLRPeriods, dSlope, dEnd)
            afReg(i) = CSng(dEnd)
            Dim dSq As Double = 0
            For k As Integer = 0 To nLRPeriods - 1
                ' Walks back from the end value one slope per bar to the fitted value at window
                ' position k.
                Dim dFit As Double = dEnd - dSlope * (nLRPeriods - 1 - k)
                dSq += (afData(i - nLRPeriods + 1 + k) - dFit) ^ 2
            Next
            ' Standard error of the fit. Example squared residuals summing to 8 over 10 periods:
            ' √(8 / 8) = 1, so bands at ±2.
            afErr(i) = CSng(Math.Sqrt(dSq / (nLRPeriods - 2)))
        Next
        Dim nFrom As Integer = nFirst + nLRPeriods - 1
        ' Both the fit and the error are smoothed from the first fitted bar, so their leading
        ' zeros are left out.
        Dim afMid As Single() = SMA(afReg, nFrom, nLast, nSmoothingPeriods)
        Dim afE As Single() = SMA(afErr, nFrom, nLast, nSmoothingPeriods)
        afLower = NewOut(afData.Length) : afMiddle = NewOut(afData.Length) : afUpper = NewOut(afData.Length)
        For i As Integer = nFrom + nSmoothingPeriods - 1 To nLast
            Dim j As Integer = i + nOffset
            ' As with the envelopes, values shifted outside the span are dropped.
            If j >= nFirst AndAlso j <= nLast Then
                afMiddle(j) = afMid(i)
                afUpper(j) = afMid(i) + 2 * afE(i)
                afLower(j) = afMid(i) - 2 * afE(i)
            End If
        Next
        Return True
    End Function

    ''' <summary>SMA of the typical price ± SMA of the bar range.</summary>
    Public Overrides Function indKeltnerChannel(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afUpper As Single(), ByRef afLower As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afTP As Single() = Nothing, afR As Single() = Nothing
        ' Checks low and close and the span before the period is checked.
        If Not indTypicalPrice(nStart, nEnd, afHigh, afLow, afClose, afTP) Then Return False
        If Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        ' Its checks were already passed, so its result is not tested.
        indTradingRange(nStart, nEnd, afHigh, afLow, afR)
        Dim afMid As Single() = SMA(afTP, nFirst, nLast, nPeriods), afRng As Single() = SMA(afR, nFirst, nLast, nPeriods)
        afUpper = NewOut(afHigh.Length) : afLower = NewOut(afHigh.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            ' The band width is the average bar range, not a true-range average. Example average
            ' typical price 100, average range 3: 103 and 97.
            afUpper(i) = afMid(i) + afRng(i)
            afLower(i) = afMid(i) - afRng(i)
        Next
        Return True
    End Function

    ''' <summary>Wilder's average true range.</summary>
    Public Overrides Function indWildersVolatility(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        ' The first value, at nFirst + nPeriods - 1, includes the plain high-low range of the
        ' first bar.
        afResult = ATR(afHigh, afLow, afClose, nFirst, nLast, nPeriods)
        Return True
    End Function

    ''' <summary>Percent change over nPeriods of the EMA(nPeriods) of the bar range.</summary>
    Public Overrides Function indChaikinVolatility(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afR As Single() = Nothing
        ' 2n bars: n to seed the average and n more to compare it with itself n bars back.
        If Not AllSet(afLow) OrElse Not Range(afHigh, nStart, nEnd, 2 * nPeriods, nFirst, nLast) Then Return False
        ' Its checks were already passed, so its result is not tested.
        indTradingRange(nStart, nEnd, afHigh, afLow, afR)
        Dim afE As Single() = EMA(afR, nFirst, nLast, nPeriods)
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst + 2 * nPeriods - 1 To nLast
            ' Example average range 3 now and 2 ten bars ago: 50. First output at nFirst + 2n - 1.
            afResult(i) = 100 * Div(afE(i) - afE(i - nPeriods), afE(i - nPeriods))
        Next
        Return True
    End Function

    ''' <summary>True range over the Wilder ATR of nPeriods.</summary>
    Public Overrides Function indVolatilityRatio(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afTR As Single() = TrueRange(afHigh, afLow, afClose, nFirst, nLast)
        ' Seeded from nFirst, so the first ratio is at nFirst + nPeriods - 1.
        Dim afATR As Single() = Wilder(afTR, nFirst, nLast, nPeriods)
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            ' The current true range is part of the average it is divided by. Example true range 6
            ' over an average of 3: 2.
            afResult(i) = Div(afTR(i), afATR(i))
        Next
        Return True
    End Function

    ''' <summary>ATR(nPeriods1) as a percent of the SMA(nPeriods2) of the close.</summary>
    Public Overrides Function indVolatilityPriceRatio(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If nPeriods1 < 1 OrElse nPeriods2 < 1 OrElse Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, Math.Max(nPeriods1, nPeriods2), nFirst, nLast) Then Return False
        Dim afATR As Single() = ATR(afHigh, afLow, afClose, nFirst, nLast, nPeriods1)
        Dim afMA As Single() = SMA(afClose, nFirst, nLast, nPeriods2)
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst + Math.Max(nPeriods1, nPeriods2) - 1 To nLast
            ' Example true range average 2 on an average close of 80: 2.5.
            afResult(i) = 100 * Div(afATR(i), afMA(i))
        Next
        Return True
    End Function

    ''' <summary>Breakout level: the open plus nPeriods2 percent of the prior bar's ATR(nPeriods1).</summary>
    Public Overrides Function indVolatilityBreakout(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afOpen As Single(), ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' nPeriods2 is a percent multiplier, not a period, and is not checked.
        If nPeriods1 < 1 OrElse Not AllSet(afHigh, afLow, afClose) OrElse Not Range(afOpen, nStart, nEnd, nPeriods1 + 1, nFirst, nLast) Then Return False
        Dim afATR As Single() = ATR(afHigh, afLow, afClose, nFirst, nLast, nPeriods1)
        afResult = NewOut(afOpen.Length)
        For i As Integer = nFirst + nPeriods1 To nLast
            ' Uses the previous bar's average, so output starts at nFirst + nPeriods1. Example
            ' open 100, average 4, 50 percent: 102.
            afResult(i) = afOpen(i) + afATR(i - 1) * nPeriods2 / 100.0F
        Next
        Return True
    End Function

    ''' <summary>Prior close ± fRange × ATR(nPeriods) of the prior bar; the third output is not used.</summary>
    Public Overrides Function indVolatilityBreakoutRange(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByVal fRange As Single, ByRef afUpper As Single(), ByRef afLower As Single(), ByRef afUnused As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The third output is left as the caller passed it.
        If nPeriods < 1 OrElse Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        Dim afATR As Single() = ATR(afHigh, afLow, afClose, nFirst, nLast, nPeriods)
        afUpper = NewOut(afHigh.Length) : afLower = NewOut(afHigh.Length)
        For i As Integer = nFirst + nPeriods To nLast
            ' Example previous close 100, previous average 4, range 1.5: 106 and 94.
            afUpper(i) = afClose(i - 1) + fRange * afATR(i - 1)
            afLower(i) = afClose(i - 1) - fRange * afATR(i - 1)
        Next
        Return True
    End Function

    ''' <summary>Random walk index: outputs high, low and their difference.</summary>
    Public Overrides Function indRandomWalk(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nLBMin As Integer, ByVal nLBMax As Integer, ByRef afRWHigh As Single(), ByRef afRWLow As Single(), ByRef afValues As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The look-back runs from nLBMin to nLBMax, each value giving its own ratio.
        If nLBMin < 1 OrElse nLBMax < nLBMin Then Return False
        If Not AllSet(afLow, afClose) OrElse Not Range(afHigh, nStart, nEnd, nLBMax + 1, nFirst, nLast) Then Return False
        Dim afTR As Single() = TrueRange(afHigh, afLow, afClose, nFirst, nLast)
        afRWHigh = NewOut(afHigh.Length) : afRWLow = NewOut(afHigh.Length) : afValues = NewOut(afHigh.Length)
        ' The largest look-back reaches back to i - nLBMax, so output starts at nFirst + nLBMax;
        ' the averaged windows never include the first bar's plain range.
        For i As Integer = nFirst + nLBMax To nLast
            Dim dHi As Double = 0, dLo As Double = 0
            For n As Integer = nLBMin To nLBMax
                Dim dATR As Double = 0
                For k As Integer = i - n + 1 To i
                    dATR += afTR(k)
                Next
                ' A plain mean of the true ranges over n bars, not a Wilder average.
                dATR /= n
                If dATR > 0 Then
                    ' Example high 110 against a low 4 bars back of 100, average 2.5: 10 / (2.5 ×
                    ' 2) = 2. The best of all look-backs is kept, never below 0.
                    dHi = Math.Max(dHi, (afHigh(i) - afLow(i - n)) / (dATR * Math.Sqrt(n)))
                    dLo = Math.Max(dLo, (afHigh(i - n) - afLow(i)) / (dATR * Math.Sqrt(n)))
                End If
            Next
            afRWHigh(i) = CSng(dHi) : afRWLow(i) = CSng(dLo) : afValues(i) = CSng(dHi - dLo)
        Next
        Return True
    End Function

    ''' <summary>Counts, over the last nPeriods bars, gaps up (bBull) and/or down (bBear) larger than fValue in the given units.</summary>
    Public Overrides Function indGapCounter(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afOpen As Single(), ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer, ByVal bBull As Boolean, ByVal bBear As Boolean, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' At least two bars, as each gap compares a bar with the one before it.
        If nPeriods < 1 OrElse Not AllSet(afHigh, afLow, afClose) OrElse Not Range(afOpen, nStart, nEnd, 2, nFirst, nLast) Then Return False
        Dim afATR As Single() = Nothing
        If enuUnits = enuPriceUnit.enuPriceUnitATR Then
            ' In ATR units the average needs its own bar count; before its first value the average
            ' is 0, so on those bars any gap at all counts.
            If nATRPeriods < 1 OrElse nLast - nFirst + 1 < nATRPeriods Then Return False
            afATR = ATR(afHigh, afLow, afClose, nFirst, nLast, nATRPeriods)
        End If
        Dim abGap(afOpen.Length - 1) As Boolean
        For i As Integer = nFirst + 1 To nLast
            Dim dMin As Double
            Select Case enuUnits
                Case enuPriceUnit.enuPriceUnitATR : dMin = fValue * afATR(i - 1)
                ' Percent of the previous close. Example 1 percent of 200: 2, so a low of 204 over
                ' a previous high of 201 counts.
                Case enuPriceUnit.enuPriceUnitPercent : dMin = fValue / 100.0 * afClose(i - 1)
                Case Else : dMin = fValue
            End Select
            If bBull AndAlso afLow(i) - afHigh(i - 1) > dMin Then abGap(i) = True
            ' Either side can flag the bar; a bar is counted once even if both tests could hold.
            If bBear AndAlso afLow(i - 1) - afHigh(i) > dMin Then abGap(i) = True
        Next
        afResult = NewOut(afOpen.Length)
        For i As Integer = nFirst + 1 To nLast
            Dim nCount As Integer = 0
            ' The count window is cut off at the first bar that can hold a gap.
            For k As Integer = Math.Max(nFirst + 1, i - nPeriods + 1) To i
                If abGap(k) Then nCount += 1
            Next
            afResult(i) = nCount
        Next
        Return True
    End Function

#End Region

#Region "Volume"

    Public Overrides Function indOnBalanceVol(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afClose As Single(), ByRef afVolume As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afVolume) OrElse Not Range(afClose, nStart, nEnd, nFirst, nLast) Then Return False
        ' The line starts at 0 on bar nFirst.
        afResult = NewOut(afClose.Length)
        For i As Integer = nFirst + 1 To nLast
            ' Adds the volume on a higher close, subtracts it on a lower one, keeps the level on
            ' an unchanged close.
            afResult(i) = afResult(i - 1) + Math.Sign(afClose(i) - afClose(i - 1)) * afVolume(i)
        Next
        Return True
    End Function

    Public Overrides Function indAccumDist(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afVolume As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow, afClose, afVolume) OrElse Not Range(afHigh, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        Dim dSum As Double = 0
        For i As Integer = nFirst To nLast
            ' Close location from -1 at the low to 1 at the high, times volume. Example high 12,
            ' low 8, close 11 with 1000: +500.
            dSum += Div((afClose(i) - afLow(i)) - (afHigh(i) - afClose(i)), afHigh(i) - afLow(i)) * afVolume(i)
            afResult(i) = CSng(dSum)
        Next
        Return True
    End Function

    ''' <summary>EMA(3) - EMA(10) of the accumulation/distribution line.</summary>
    Public Overrides Function indChaikinOsc(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afVolume As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afAD As Single() = Nothing
        If Not indAccumDist(nStart, nEnd, afHigh, afLow, afClose, afVolume, afAD) Then Return False
        ' The slower average needs 10 bars.
        If Not Range(afHigh, nStart, nEnd, 10, nFirst, nLast) Then Return False
        Dim af3 As Single() = EMA(afAD, nFirst, nLast, 3), af10 As Single() = EMA(afAD, nFirst, nLast, 10)
        afResult = NewOut(afHigh.Length)
        ' Both averages start at nFirst on the accumulation line; output begins where the 10-bar
        ' average has its first value.
        For i As Integer = nFirst + 9 To nLast
            afResult(i) = af3(i) - af10(i)
        Next
        Return True
    End Function

    Public Overrides Function indChaikinMoneyFlow(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afVolume As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow, afClose, afVolume) OrElse Not Range(afHigh, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afMF(afHigh.Length - 1) As Single
        For i As Integer = nFirst To nLast
            ' The same close-location times volume as indAccumDist, kept per bar instead of
            ' summed.
            afMF(i) = Div((afClose(i) - afLow(i)) - (afHigh(i) - afClose(i)), afHigh(i) - afLow(i)) * afVolume(i)
        Next
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            ' Summed flow over summed volume for the window. Example flow 300 on volume 1000: 0.3.
            afResult(i) = CSng(Ratio(afMF, afVolume, i, nPeriods))
        Next
        Return True
    End Function

    Public Overrides Function indMoneyFlowIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afVolume As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afTP As Single() = Nothing
        ' Checks volume, then low, close and the span through the typical price.
        If Not AllSet(afVolume) OrElse Not indTypicalPrice(nStart, nEnd, afHigh, afLow, afClose, afTP) Then Return False
        If nPeriods < 1 OrElse Not Range(afHigh, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst + nPeriods To nLast
            Dim dPos As Double = 0, dNeg As Double = 0
            For k As Integer = i - nPeriods + 1 To i
                If afTP(k) > afTP(k - 1) Then dPos += afTP(k) * afVolume(k)
                ' A bar's flow is its typical price times volume, sorted by whether the typical
                ' price rose or fell; unchanged bars add to neither.
                If afTP(k) < afTP(k - 1) Then dNeg += afTP(k) * afVolume(k)
            Next
            ' Example positive 300, negative 100: 100 - 100 / 4 = 75. No negative flow gives 100.
            afResult(i) = CSng(If(dNeg = 0, 100, 100 - 100 / (1 + dPos / dNeg)))
        Next
        Return True
    End Function

    Public Overrides Function indNegVolumeIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afClose As Single(), ByRef afVolume As Single(), ByRef afResult As Single()) As Boolean
        ' Changes only on bars whose volume fell.
        Return VolumeIndex(nStart, nEnd, afClose, afVolume, afResult, False)
    End Function

    Public Overrides Function indPosVolumeIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afClose As Single(), ByRef afVolume As Single(), ByRef afResult As Single()) As Boolean
        ' Changes only on bars whose volume rose.
        Return VolumeIndex(nStart, nEnd, afClose, afVolume, afResult, True)
    End Function

    ' Starts at 1000 and moves by the close's percent change on bars whose volume rose (bUp) or fell.
    Private Shared Function VolumeIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afResult() As Single, ByVal bUp As Boolean) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afVolume) OrElse Not Range(afClose, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afClose.Length)
        ' The index starts at 1000 on the span's first bar.
        afResult(nFirst) = 1000
        For i As Integer = nFirst + 1 To nLast
            If (bUp AndAlso afVolume(i) > afVolume(i - 1)) OrElse (Not bUp AndAlso afVolume(i) < afVolume(i - 1)) Then
                ' Example 1000 with the close moving 50 to 51: 1020. A previous close of 0 leaves
                ' the level unchanged.
                afResult(i) = afResult(i - 1) * (1 + Div(afClose(i) - afClose(i - 1), afClose(i - 1)))
            Else
                afResult(i) = afResult(i - 1)
            End If
        Next
        Return True
    End Function

    Public Overrides Function indForceIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afClose As Single(), ByRef afVolume As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afVolume) OrElse Not Range(afClose, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afClose.Length)
        For i As Integer = nFirst + 1 To nLast
            ' Example close up 1 on volume 2000: 2000. Bar nFirst stays 0.
            afResult(i) = (afClose(i) - afClose(i - 1)) * afVolume(i)
        Next
        Return True
    End Function

    ''' <summary>Midpoint move over the box ratio (volume/10000 over range), SMA over nPeriods.</summary>
    Public Overrides Function indEaseOfMovement(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afVolume As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' nPeriods + 1 bars: one for the first move and nPeriods for the average.
        If nPeriods < 1 OrElse Not AllSet(afLow, afVolume) OrElse Not Range(afHigh, nStart, nEnd, nPeriods + 1, nFirst, nLast) Then Return False
        Dim afRaw(afHigh.Length - 1) As Single
        For i As Integer = nFirst + 1 To nLast
            Dim dMove As Double = (afHigh(i) + afLow(i)) / 2 - (afHigh(i - 1) + afLow(i - 1)) / 2
            ' Example midpoint move 1, range 2, volume 20000: 1 × 2 / 2 = 1. Zero volume gives 0.
            afRaw(i) = Div(dMove * (afHigh(i) - afLow(i)), afVolume(i) / 10000.0)
        Next
        ' Averaging starts at the first move, so the first output is at nFirst + nPeriods.
        afResult = SMA(afRaw, nFirst + 1, nLast, nPeriods)
        Return True
    End Function

    Public Overrides Function indVolOsc(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        ' Runs indPriceOscillator on the series given, so the result is a difference of simple
        ' averages.
        Return indPriceOscillator(nStart, nEnd, afData, nPeriods1, nPeriods2, afResult)
    End Function

    ''' <summary>100 × (EMA(n1) - EMA(n2))/EMA(n2) of the volume.</summary>
    Public Overrides Function indPercentageVolumeOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afVolume As Single(), ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If nPeriods1 < 1 OrElse nPeriods2 < 1 OrElse Not Range(afVolume, nStart, nEnd, Math.Max(nPeriods1, nPeriods2), nFirst, nLast) Then Return False
        Dim af1 As Single() = EMA(afVolume, nFirst, nLast, nPeriods1), af2 As Single() = EMA(afVolume, nFirst, nLast, nPeriods2)
        afResult = NewOut(afVolume.Length)
        For i As Integer = nFirst + Math.Max(nPeriods1, nPeriods2) - 1 To nLast
            ' Example fast 1200, slow 1000: 20. A slow average of 0 gives 0.
            afResult(i) = 100 * Div(af1(i) - af2(i), af2(i))
        Next
        Return True
    End Function

    ''' <summary>Running sum of volume × percent change of the close, SMA over nPeriods when above 1.</summary>
    Public Overrides Function indVolumePriceTrend(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afClose As Single(), ByRef afVolume As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' nPeriods is checked through Range, so a value below 1 fails even though 1 means no
        ' averaging.
        If Not AllSet(afVolume) OrElse Not Range(afClose, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afRaw(afClose.Length - 1) As Single
        For i As Integer = nFirst + 1 To nLast
            ' Example volume 1000 with the close moving 50 to 51: +20 added to the running total.
            afRaw(i) = afRaw(i - 1) + afVolume(i) * Div(afClose(i) - afClose(i - 1), afClose(i - 1))
        Next
        afResult = If(nPeriods > 1, SMA(afRaw, nFirst, nLast, nPeriods), afRaw)
        Return True
    End Function

    ''' <summary>Volume accumulation: running sum of volume × close location in the bar (source 0), or × sign of close - open (other).</summary>
    Public Overrides Function indVolAccumulation(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afOpen As Single(), ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afVolume As Single(), ByVal nPeriods As Integer, ByVal nCalculationSource As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afHigh, afLow, afClose, afVolume) OrElse Not Range(afOpen, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        Dim afRaw(afOpen.Length - 1) As Single
        Dim dSum As Double = 0
        For i As Integer = nFirst To nLast
            If nCalculationSource = 0 Then
                ' Close location from -0.5 at the low to 0.5 at the high. Example high 12, low 8,
                ' close 11 with 1000: +250.
                dSum += afVolume(i) * Div(afClose(i) - (afHigh(i) + afLow(i)) / 2, afHigh(i) - afLow(i))
            Else
                ' Adds the volume on a close above the open, subtracts it below, adds nothing when
                ' equal.
                dSum += afVolume(i) * Math.Sign(afClose(i) - afOpen(i))
            End If
            afRaw(i) = CSng(dSum)
        Next
        afResult = If(nPeriods > 1, SMA(afRaw, nFirst, nLast, nPeriods), afRaw)
        Return True
    End Function

    ''' <summary>Klinger volume oscillator EMA(34) - EMA(55) of volume force, trigger EMA(nPeriods) (13 when below 1).</summary>
    Public Overrides Function indKlingerOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByRef afVolume As Single(), ByRef afKVO As Single(), ByRef afTrigger As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' A period below 1 is replaced by 13 for this call only.
        If nPeriods < 1 Then nPeriods = 13
        ' 56 bars: the first one-bar change at nFirst + 1 plus 55 for the slower average.
        If Not AllSet(afLow, afClose, afVolume) OrElse Not Range(afHigh, nStart, nEnd, 56, nFirst, nLast) Then Return False
        Dim afVF(afHigh.Length - 1) As Single
        For i As Integer = nFirst + 1 To nLast
            Dim dTP As Double = afHigh(i) + afLow(i) + afClose(i), dPrev As Double = afHigh(i - 1) + afLow(i - 1) + afClose(i - 1)
            ' Full volume with a sign: positive when high + low + close did not fall, negative
            ' otherwise.
            afVF(i) = CSng(afVolume(i) * If(dTP >= dPrev, 1, -1))
        Next
        Dim af34 As Single() = EMA(afVF, nFirst + 1, nLast, 34), af55 As Single() = EMA(afVF, nFirst + 1, nLast, 55)
        afKVO = NewOut(afHigh.Length)
        ' Both averages start at nFirst + 1; the 55-bar average first has a value at nFirst + 55.
        For i As Integer = nFirst + 55 To nLast
            afKVO(i) = af34(i) - af55(i)
        Next
        ' With too few bars for the trigger it is all zeros, but True is still returned.
        If nLast - (nFirst + 55) + 1 >= nPeriods Then
            afTrigger = EMA(afKVO, nFirst + 55, nLast, nPeriods)
        Else
            afTrigger = NewOut(afHigh.Length)
        End If
        Return True
    End Function

    ''' <summary>Bill Williams' market facilitation index: range over volume.</summary>
    Public Overrides Function indMarketFacilitationIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afVolume As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afLow, afVolume) OrElse Not Range(afHigh, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afHigh.Length)
        For i As Integer = nFirst To nLast
            ' Example range 2 on volume 1000: 0.002. Zero volume gives 0.
            afResult(i) = Div(afHigh(i) - afLow(i), afVolume(i))
        Next
        Return True
    End Function

    ''' <summary>Wilder's accumulation swing index: running sum of the swing index with limit move fLimitMove.</summary>
    Public Overrides Function indAccumulationSwingIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afOpen As Single(), ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal nPeriods As Integer, ByVal fLimitMove As Single, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not AllSet(afHigh, afLow, afClose) OrElse Not Range(afOpen, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afOpen.Length)
        ' A limit move of 0 returns an all-zero line without computing anything.
        If fLimitMove = 0 Then Return True
        Dim dSum As Double = 0
        For i As Integer = nFirst + 1 To nLast
            Dim dHC As Double = Math.Abs(afHigh(i) - afClose(i - 1)), dLC As Double = Math.Abs(afLow(i) - afClose(i - 1))
            Dim dHL As Double = afHigh(i) - afLow(i), dCO As Double = Math.Abs(afClose(i - 1) - afOpen(i - 1))
            Dim dR As Double
            ' The divisor uses the largest of the three distances. Example high 53, low 50,
            ' previous close 50, opens 51 and 49: distance to high 3 is largest, giving 3 + 0.25 ×
            ' 1 = 3.25.
            If dHC >= dLC AndAlso dHC >= dHL Then
                dR = dHC - 0.5 * dLC + 0.25 * dCO
            ElseIf dLC >= dHC AndAlso dLC >= dHL Then
                dR = dLC - 0.5 * dHC + 0.25 * dCO
            Else
                dR = dHL + 0.25 * dCO
            End If
            Dim dN As Double = (afClose(i) - afClose(i - 1)) + 0.5 * (afClose(i) - afOpen(i)) + 0.25 * (afClose(i - 1) - afOpen(i - 1))
            ' Example continued: the change 2 + 0.5 + 0.25 = 2.75, so 50 × 2.75 / 3.25 × 3 / 10 ≈
            ' 12.7 is added.
            If dR <> 0 Then dSum += 50 * dN / dR * Math.Max(dHC, dLC) / fLimitMove
            afResult(i) = CSng(dSum)
        Next
        Return True
    End Function

#End Region

#Region "Relative and statistics"

    ' One-bar returns of afData.
    Private Shared Function Returns(ByVal afData() As Single, ByVal nFirst As Integer, ByVal nLast As Integer) As Single()
        Dim af(afData.Length - 1) As Single
        For i As Integer = nFirst + 1 To nLast
            ' Bar nFirst stays 0; a previous value of 0 gives 0.
            af(i) = Div(afData(i) - afData(i - 1), afData(i - 1))
        Next
        Return af
    End Function

    Private Shared Function CoVar(ByVal af1() As Single, ByVal af2() As Single, ByVal i As Integer, ByVal n As Integer, ByRef dVar1 As Double, ByRef dVar2 As Double) As Double
        ' Two passes: the means first, then the spread around them.
        Dim dM1 As Double = 0, dM2 As Double = 0
        For k As Integer = i - n + 1 To i
            dM1 += af1(k) : dM2 += af2(k)
        Next
        dM1 /= n : dM2 /= n
        Dim dCov As Double = 0
        dVar1 = 0 : dVar2 = 0
        For k As Integer = i - n + 1 To i
            dCov += (af1(k) - dM1) * (af2(k) - dM2)
            dVar1 += (af1(k) - dM1) ^ 2
            dVar2 += (af2(k) - dM2) ^ 2
        Next
        dVar1 /= n : dVar2 /= n
        ' Population figures (divided by n); the variances come back through the ByRef arguments.
        Return dCov / n
    End Function

    ''' <summary>Beta of afData's returns against afRef's returns over nPeriods.</summary>
    Public Overrides Function indBeta(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afData As Single(), ByRef afRef As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' The reference series must reach the last bar; nPeriods + 1 prices give nPeriods returns.
        If nPeriods < 1 OrElse afRef Is Nothing OrElse Not Range(afData, nStart, nEnd, nPeriods + 1, nFirst, nLast) OrElse afRef.Length <= nLast Then Return False
        Dim afR1 As Single() = Returns(afData, nFirst, nLast), afR2 As Single() = Returns(afRef, nFirst, nLast)
        afResult = NewOut(afData.Length)
        ' Returns start at nFirst + 1, so the first full window ends at nFirst + nPeriods.
        For i As Integer = nFirst + nPeriods To nLast
            Dim dV1, dV2 As Double
            ' Covariance over the reference's variance. Example 0.0002 over 0.0001: 2. A flat
            ' reference gives 0.
            afResult(i) = Div(CoVar(afR1, afR2, i, nPeriods, dV1, dV2), dV2)
        Next
        Return True
    End Function

    ''' <summary>enuUnitPrice: afData/afRef; enuUnitReturn: nPeriods-bar percent return of afData minus that of afRef.</summary>
    Public Overrides Function indRelativeStrength(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal enuUnit As enuUnitType, ByRef afData As Single(), ByRef afRef As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If afRef Is Nothing OrElse Not Range(afData, nStart, nEnd, nFirst, nLast) OrElse afRef.Length <= nLast Then Return False
        afResult = NewOut(afData.Length)
        If enuUnit = enuUnitType.enuUnitReturn Then
            ' The period matters only in return mode, and only there is it checked.
            If nPeriods < 1 OrElse nLast - nFirst < nPeriods Then Return False
            For i As Integer = nFirst + nPeriods To nLast
                ' Example data 100 to 110 (10 percent) and reference 200 to 210 (5 percent): 5.
                afResult(i) = 100 * (Div(afData(i) - afData(i - nPeriods), afData(i - nPeriods)) - Div(afRef(i) - afRef(i - nPeriods), afRef(i - nPeriods)))
            Next
        Else
            For i As Integer = nFirst To nLast
                ' Example 50 over 25: 2. A reference of 0 gives 0.
                afResult(i) = Div(afData(i), afRef(i))
            Next
        End If
        Return True
    End Function

    Public Overrides Function indCorrelation(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData1 As Single(), ByRef afData2 As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' Computed on the raw values; a period below 1 is rejected by Range.
        If afData2 Is Nothing OrElse Not Range(afData1, nStart, nEnd, nPeriods, nFirst, nLast) OrElse afData2.Length <= nLast Then Return False
        afResult = NewOut(afData1.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim dV1, dV2 As Double
            Dim dCov As Double = CoVar(afData1, afData2, i, nPeriods, dV1, dV2)
            ' From -1 to 1; a window with no spread in either series gives 0.
            afResult(i) = Div(dCov, Math.Sqrt(dV1 * dV2))
        Next
        Return True
    End Function

    ''' <summary>Correlation of the two series' one-bar returns.</summary>
    Public Overrides Function indCorrelationNormalized(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData1 As Single(), ByRef afData2 As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        ' nPeriods + 1 values give nPeriods returns; the period is checked here because Range
        ' would accept the extra bar.
        If nPeriods < 1 OrElse afData2 Is Nothing OrElse Not Range(afData1, nStart, nEnd, nPeriods + 1, nFirst, nLast) OrElse afData2.Length <= nLast Then Return False
        Dim afR1 As Single() = Returns(afData1, nFirst, nLast), afR2 As Single() = Returns(afData2, nFirst, nLast)
        afResult = NewOut(afData1.Length)
        For i As Integer = nFirst + nPeriods To nLast
            Dim dV1, dV2 As Double
            ' The same as indCorrelation, applied to the returns.
            afResult(i) = Div(CoVar(afR1, afR2, i, nPeriods, dV1, dV2), Math.Sqrt(dV1 * dV2))
        Next
        Return True
    End Function

    Public Overrides Function indCoVariance(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData1 As Single(), ByRef afData2 As Single(), ByVal nPeriods As Integer, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If afData2 Is Nothing OrElse Not Range(afData1, nStart, nEnd, nPeriods, nFirst, nLast) OrElse afData2.Length <= nLast Then Return False
        afResult = NewOut(afData1.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim dV1, dV2 As Double
            ' Population covariance of the raw values over the window.
            afResult(i) = CSng(CoVar(afData1, afData2, i, nPeriods, dV1, dV2))
        Next
        Return True
    End Function

    ''' <summary>Wilder's commodity selection index: ADXR × ATR × (V/√M) × 1/(150 + C) × 100, V = big-point value, M = margin.</summary>
    Public Overrides Function indCommoditySelectionIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh As Single(), ByRef afLow As Single(), ByRef afClose As Single(), ByVal fMargin As Double, ByVal fPriceFactor As Double, ByVal nPeriods As Integer, ByVal fCommission As Single, ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        Dim afADX As Single() = Nothing, afADXR As Single() = Nothing, afP As Single() = Nothing, afM As Single() = Nothing
        ' The margin goes under a square root, so it must be above 0; indADX checks the rest.
        If fMargin <= 0 OrElse Not indADX(nStart, nEnd, afHigh, afLow, afClose, nPeriods, afADX, afADXR, afP, afM) Then Return False
        ' Only re-derives the span that indADX already accepted.
        Range(afHigh, nStart, nEnd, nFirst, nLast)
        Dim afATR As Single() = ATR(afHigh, afLow, afClose, nFirst, nLast, nPeriods)
        ' Example price factor 50, margin 2500 (root 50), commission 0: 50 / 50 / 150 × 100 ≈
        ' 0.667.
        Dim dK As Double = fPriceFactor / Math.Sqrt(fMargin) / (150 + fCommission) * 100
        afResult = NewOut(afHigh.Length)
        ' ADXR is 0 before nFirst + 3n - 1, so earlier bars come out 0. Example ADXR 30, ATR 2: 30
        ' × 2 × 0.667 = 40.
        For i As Integer = nFirst To nLast
            afResult(i) = CSng(afADXR(i) * afATR(i) * dK)
        Next
        Return True
    End Function

#End Region

#Region "Math"

    Public Overrides Function indAbsoluteValue(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Abs)
    End Function

    Public Overrides Function indACoSine(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        ' Inputs outside -1 to 1 give NaN.
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Acos)
    End Function

    Public Overrides Function indASine(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Asin)
    End Function

    Public Overrides Function indATan(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Atan)
    End Function

    Public Overrides Function indATan2(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData1 As Single(), ByRef afData2 As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If afData2 Is Nothing OrElse Not Range(afData1, nStart, nEnd, nFirst, nLast) OrElse afData2.Length <= nLast Then Return False
        afResult = NewOut(afData1.Length)
        For i As Integer = nFirst To nLast
            ' The first series is the y argument and the second the x argument of Atan2.
            afResult(i) = CSng(Math.Atan2(afData1(i), afData2(i)))
        Next
        Return True
    End Function

    Public Overrides Function indCoSine(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Cos)
    End Function

    Public Overrides Function indCoSineH(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Cosh)
    End Function

    Public Overrides Function indSine(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Sin)
    End Function

    Public Overrides Function indSineH(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Sinh)
    End Function

    Public Overrides Function indTan(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Tan)
    End Function

    Public Overrides Function indTanH(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Tanh)
    End Function

    Public Overrides Function indExponential(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Exp)
    End Function

    Public Overrides Function indLog(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        ' Zero gives negative infinity and negative values give NaN.
        Return Map(nStart, nEnd, afData, afResult, Function(d As Double) Math.Log(d))
    End Function

    Public Overrides Function indLog10(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Log10)
    End Function

    Public Overrides Function indSquareRoot(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        ' Negative values give NaN.
        Return Map(nStart, nEnd, afData, afResult, AddressOf Math.Sqrt)
    End Function

    Public Overrides Function indRoundTheArray(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        ' Halves round away from zero: 2.5 gives 3 and -2.5 gives -3.
        Return Map(nStart, nEnd, afData, afResult, Function(d As Double) Math.Round(d, MidpointRounding.AwayFromZero))
    End Function

    Public Overrides Function indFracPortion(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        ' The sign is kept: 3.75 gives 0.75 and -3.75 gives -0.75.
        Return Map(nStart, nEnd, afData, afResult, Function(d As Double) d - Math.Truncate(d))
    End Function

    Public Overrides Function indRaiseToPower(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal dblExponent As Double, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        ' A negative base with a fractional exponent gives NaN.
        Return Map(nStart, nEnd, afData, afResult, Function(d As Double) Math.Pow(d, dblExponent))
    End Function

    Public Overrides Function indInteger(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef anResult As Integer()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nFirst, nLast) Then Return False
        ReDim anResult(afData.Length - 1)
        For i As Integer = nFirst To nLast
            ' Truncates toward zero (3.9 gives 3, -3.9 gives -3); values beyond the Integer range
            ' make CInt throw an OverflowException.
            anResult(i) = CInt(Math.Truncate(afData(i)))
        Next
        Return True
    End Function

    Public Overrides Function indCumulativeSum(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        Dim dSum As Double = 0
        ' Sums in Double and starts afresh at nFirst, so earlier bars are not included.
        For i As Integer = nFirst To nLast
            dSum += afData(i)
            afResult(i) = CSng(dSum)
        Next
        Return True
    End Function

    Public Overrides Function indSummation(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        ' The moving average times the period gives the rolling sum. Example 3 periods on 1, 2, 3:
        ' 2 × 3 = 6.
        afResult = SMA(afData, nFirst, nLast, nPeriods)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            afResult(i) = afResult(i) * nPeriods
        Next
        Return True
    End Function

    ''' <summary>(highest + lowest)/2 of the last nPeriods values.</summary>
    Public Overrides Function indMidPoint(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            ' Example highest 20, lowest 10: 15.
            afResult(i) = (HHV(afData, i, nPeriods) + LLV(afData, i, nPeriods)) / 2
        Next
        Return True
    End Function

    ''' <summary>Most frequent value of the last nPeriods; on a tie nType 0 takes the lowest such value, other types the highest.</summary>
    Public Overrides Function indMode(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal nType As Integer, ByRef afData As Single(), ByRef afResult As Single()) As Boolean
        Dim nFirst, nLast As Integer
        If Not Range(afData, nStart, nEnd, nPeriods, nFirst, nLast) Then Return False
        afResult = NewOut(afData.Length)
        For i As Integer = nFirst + nPeriods - 1 To nLast
            Dim afWin(nPeriods - 1) As Single
            Array.Copy(afData, i - nPeriods + 1, afWin, 0, nPeriods)
            ' The copy is sorted so that equal values lie side by side; equality is exact.
            Array.Sort(afWin)
            Dim fBest As Single = afWin(0), nBest As Integer = 0, nRun As Integer = 0
            For k As Integer = 0 To nPeriods - 1
                nRun = If(k > 0 AndAlso afWin(k) = afWin(k - 1), nRun + 1, 1)
                ' Type 0 needs a strictly longer run, so the first (lowest) of tied values stays;
                ' other types take ties, so the last (highest) wins. Example 3, 1, 3, 1: type 0
                ' gives 1, others 3.
                If nRun > nBest OrElse (nRun = nBest AndAlso nType <> 0) Then
                    nBest = nRun : fBest = afWin(k)
                End If
            Next
            afResult(i) = fBest
        Next
        Return True
    End Function

#End Region

#Region "Market breadth"

    ''' <summary>
    ''' Market breadth series need advance/decline, new high/low, put/call and volatility index
    ''' data that the program has no source for, so this reports False and the caller falls back
    ''' to zeros.
    ''' </summary>
    Public Overrides Function indMarketBreadth(ByVal nIndicator As enuMarketBreadthIndicator, ByVal nExchange As enuMarketBreadthExchange, ByVal oDP As CNSDPBase, ByRef afResult As Single(), ByRef nStart As Integer, ByRef nCount As Integer) As Boolean
        ' All outputs are reset, so a caller sees Nothing and an empty span rather than values
        ' left from earlier.
        afResult = Nothing
        nStart = 0
        nCount = 0
        Return False
    End Function

#End Region

End Class
