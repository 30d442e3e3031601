Option Strict Off
Option Explicit On

Imports DravoNo

''' <summary>
''' The volume-at-price profile of a run of bars and the levels read from it: the value line (the
''' price increment where most volume traded), the money zone (the band around the value line
''' holding a given percent of the volume) and the volume traded at a price. The series is cut
''' into periods; each bar gets the levels of the periods before its own (or, developing, of its
''' own period up to that bar). Used by every indicator class of this library and by the Money
''' Zone Two and Three libraries.
''' </summary>
Public Module modMoneyZone

    ''' <summary>Percent of the volume inside the money zone where it is not a parameter.</summary>
    Public Const VALUE_AREA_PERCENT As Single = 70

    Public Enum enuMZOutput
        enuMZMoneyZone
        enuMZValueLine
        enuMZVolumeAtPrice
    End Enum

    ''' <summary>
    ''' Size of one price increment of the profile. Ticks use the symbol's tick size; Increments
    ''' divide the range of the profiled bars into fSize steps; otherwise fSize is in points.
    ''' </summary>
    Public Function IncrementSize(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal fTickSize As Single, ByVal fHigh As Single, ByVal fLow As Single) As Single
        Select Case nUnit
            Case enuMoneyZoneUnit.enuMoneyZoneUnitTicksPerIncrement
                Return fSize * fTickSize
            Case enuMoneyZoneUnit.enuMoneyZoneUnitIncrements
                If fSize > 0 Then Return (fHigh - fLow) / fSize
                Return 0
            Case Else
                Return fSize
        End Select
    End Function

    ''' <summary>
    ''' The period number of each bar. With the default boundary a period is nLookback bars
    ''' (nLookbackRT when two bars share a date, i.e. intraday data, else nLookbackEOD); the other
    ''' boundaries start a period at each new calendar week, month or quarter.
    ''' </summary>
    Public Function PeriodOfBars(ByVal adDate() As Date, ByVal nNumRec As Integer, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Integer()
        Dim anPeriod(nNumRec - 1) As Integer
        Dim i As Integer
        Dim bIntraday As Boolean
        Dim nLookback As Integer
        Dim nKey As Long, nLastKey As Long

        For i = 1 To nNumRec - 1
            If adDate(i).Date = adDate(i - 1).Date Then
                bIntraday = True
                Exit For
            End If
        Next
        nLookback = Math.Max(1, If(bIntraday, nLookbackRT, nLookbackEOD))

        For i = 0 To nNumRec - 1
            Select Case nBoundary
                Case enuMoneyZoneBoundaries.enuWeekly
                    nKey = adDate(i).Date.AddDays(-CInt(adDate(i).DayOfWeek)).Ticks
                Case enuMoneyZoneBoundaries.enuMonthly
                    nKey = adDate(i).Year * 12 + adDate(i).Month
                Case enuMoneyZoneBoundaries.enuQuartly
                    nKey = adDate(i).Year * 4 + (adDate(i).Month - 1) \ 3
                Case Else
                    anPeriod(i) = i \ nLookback
                    Continue For
            End Select
            If i = 0 Then
                anPeriod(i) = 0
            ElseIf nKey <> nLastKey Then
                anPeriod(i) = anPeriod(i - 1) + 1
            Else
                anPeriod(i) = anPeriod(i - 1)
            End If
            nLastKey = nKey
        Next

        Return anPeriod
    End Function

    ''' <summary>The first bar of each period that PeriodOfBars gave, with nNumRec after the last.</summary>
    Public Function PeriodStarts(ByVal anPeriod() As Integer, ByVal nNumRec As Integer) As Integer()
        Dim anStart(anPeriod(nNumRec - 1) + 1) As Integer
        For i As Integer = nNumRec - 1 To 0 Step -1
            anStart(anPeriod(i)) = i
        Next
        anStart(anStart.Length - 1) = nNumRec
        Return anStart
    End Function

    ''' <summary>
    ''' Volume by price increment of bars nFrom..nTo: each bar's volume is shared evenly among
    ''' the increments its low-high range covers.
    ''' </summary>
    Public Class CProfile
        Public ReadOnly fIncrement As Single
        Public ReadOnly nFirstBin As Integer
        Public ReadOnly afVolume() As Double

        Public Sub New(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afVol() As Single, ByVal nFrom As Integer, ByVal nTo As Integer, ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal fTickSize As Single)
            Dim i As Integer, j As Integer
            Dim fHigh As Single = Single.MinValue, fLow As Single = Single.MaxValue

            For i = nFrom To nTo
                fHigh = Math.Max(fHigh, afHigh(i))
                fLow = Math.Min(fLow, afLow(i))
            Next
            fIncrement = IncrementSize(fSize, nUnit, fTickSize, fHigh, fLow)
            ' A zero increment (a flat run priced in Increments) makes one bin of the whole run.
            If fIncrement <= 0 Then fIncrement = Math.Max(fHigh - fLow, 1.0F)

            nFirstBin = Bin(fLow)
            ReDim afVolume(Bin(fHigh) - nFirstBin)
            For i = nFrom To nTo
                Dim nLo As Integer = Bin(afLow(i)), nHi As Integer = Bin(afHigh(i))
                For j = nLo To nHi
                    afVolume(j - nFirstBin) += afVol(i) / (nHi - nLo + 1)
                Next
            Next
        End Sub

        Private Function Bin(ByVal fPrice As Single) As Integer
            ' The small allowance keeps a price that sits on an increment's lower edge in that
            ' increment despite Single rounding.
            Return CInt(Math.Floor(fPrice / fIncrement + 0.000001))
        End Function

        Private Function BinPrice(ByVal nIndex As Integer) As Single
            Return (nFirstBin + nIndex) * fIncrement
        End Function

        Private Function MaxBin() As Integer
            Dim nMax As Integer = 0
            For i As Integer = 1 To afVolume.Length - 1
                If afVolume(i) > afVolume(nMax) Then nMax = i
            Next
            Return nMax
        End Function

        ''' <summary>The middle of the increment with the most volume (the lowest such).</summary>
        Public Function ValueLine() As Single
            Return BinPrice(MaxBin()) + fIncrement / 2
        End Function

        ''' <summary>
        ''' Widens from the value line's increment, each step taking the neighbour above or below
        ''' with more volume (above on a tie), until fPercent of the volume is inside.
        ''' </summary>
        Public Sub MoneyZone(ByVal fPercent As Single, ByRef fUpper As Single, ByRef fLower As Single)
            Dim nLo As Integer = MaxBin(), nHi As Integer = nLo
            Dim fTotal As Double = 0, fInside As Double = afVolume(nLo)

            For Each f As Double In afVolume
                fTotal += f
            Next
            Do While fInside < fTotal * fPercent / 100 And (nLo > 0 Or nHi < afVolume.Length - 1)
                Dim fAbove As Double = If(nHi < afVolume.Length - 1, afVolume(nHi + 1), -1)
                Dim fBelow As Double = If(nLo > 0, afVolume(nLo - 1), -1)
                If fAbove >= fBelow Then
                    nHi += 1
                    fInside += fAbove
                Else
                    nLo -= 1
                    fInside += fBelow
                End If
            Loop
            fUpper = BinPrice(nHi + 1)
            fLower = BinPrice(nLo)
        End Sub

        ''' <summary>Volume traded in the increment holding fPrice (0 outside the profile).</summary>
        Public Function VolumeAt(ByVal fPrice As Single) As Single
            Dim n As Integer = Bin(fPrice) - nFirstBin
            If n < 0 Or n >= afVolume.Length Then Return 0
            Return CSng(afVolume(n))
        End Function
    End Class

    ''' <summary>
    ''' Fills afUpper/afLower for bars nStartRec..nNumRec-1 (earlier bars and bars with no
    ''' profile yet stay 0). Not developing: the profile of the nPeriods periods before the bar's
    ''' own. Developing: the profile of the bar's own period up to the bar. The money zone gives
    ''' its band; the value line and volume at price (at the bar's close) give one line in both.
    ''' </summary>
    Public Function CalculateLevels(ByVal nOutput As enuMZOutput, ByVal bDeveloping As Boolean, _
            ByVal nNumRec As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVol() As Single, ByVal adDate() As Date, ByVal fTickSize As Single, _
            ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries, _
            ByVal nPeriods As Integer, ByVal fPercent As Single, ByVal nStartRec As Integer, _
            ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        Dim anPeriod() As Integer
        Dim anStart() As Integer
        Dim i As Integer, p As Integer
        Dim oProfile As CProfile = Nothing
        Dim nProfilePeriod As Integer = -1

        If nNumRec <= 0 Then Return False
        ReDim afUpper(nNumRec - 1)
        ReDim afLower(nNumRec - 1)

        anPeriod = PeriodOfBars(adDate, nNumRec, nLookbackEOD, nLookbackRT, nBoundary)
        anStart = PeriodStarts(anPeriod, nNumRec)

        For i = Math.Max(0, nStartRec) To nNumRec - 1
            p = anPeriod(i)
            If bDeveloping Then
                oProfile = New CProfile(afHigh, afLow, afVol, anStart(p), i, fSize, nUnit, fTickSize)
            ElseIf p = 0 Then
                Continue For
            ElseIf p <> nProfilePeriod Then
                oProfile = New CProfile(afHigh, afLow, afVol, anStart(Math.Max(0, p - Math.Max(1, nPeriods))), anStart(p) - 1, fSize, nUnit, fTickSize)
                nProfilePeriod = p
            End If

            Select Case nOutput
                Case enuMZOutput.enuMZMoneyZone
                    oProfile.MoneyZone(fPercent, afUpper(i), afLower(i))
                Case enuMZOutput.enuMZValueLine
                    afUpper(i) = oProfile.ValueLine()
                    afLower(i) = afUpper(i)
                Case enuMZOutput.enuMZVolumeAtPrice
                    afUpper(i) = oProfile.VolumeAt(afClose(i))
                    afLower(i) = afUpper(i)
            End Select
        Next

        Return True
    End Function

End Module
