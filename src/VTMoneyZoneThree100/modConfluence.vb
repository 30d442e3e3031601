Option Strict Off
Option Explicit On

Imports DravoNo
Imports VTMoneyZone100.modMoneyZone

''' <summary>
''' Confluence of money-zone levels. At the first bar of each period the levels of the last
''' nConfluenceLookback completed periods are gathered (each period's value line, or, for volume
''' at price, the edges of its money zone, where the volume at price thins out). A level with at
''' least nMinConfluence gathered levels (itself included) within fConfluenceBuffer times the
''' average true range of nATRPeriods bars is a confluence; their mean is its price. It holds for
''' nLevelDuration periods from the last period it was found. Each bar's upper line is the
''' nearest holding confluence at or above its close, its lower line the nearest at or below (0
''' where there is none).
''' </summary>
Public Module modConfluence

    Public Function CalculateConfluence(ByVal bVolumeAtPrice As Boolean, ByVal oDP As CNSDPBase, _
            ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries, _
            ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer, _
            ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        Dim nNumRec As Integer = oDP.NumRec
        Dim anPeriod() As Integer
        Dim anStart() As Integer
        Dim aoLevels() As List(Of Single)
        Dim oHolding As New List(Of KeyValuePair(Of Single, Integer))   ' price, last period it holds
        Dim i As Integer, p As Integer, q As Integer

        If nNumRec <= 0 Then Return False
        ReDim afUpper(nNumRec - 1)
        ReDim afLower(nNumRec - 1)

        anPeriod = PeriodOfBars(oDP.ArrDate, nNumRec, nLookbackEOD, nLookbackRT, nBoundary)
        anStart = PeriodStarts(anPeriod, nNumRec)

        ' The levels of each period but the last, which no later period gathers.
        ReDim aoLevels(anPeriod(nNumRec - 1) - 1)
        For p = 0 To aoLevels.Length - 1
            Dim oProfile As New CProfile(oDP.ArrHigh, oDP.ArrLow, oDP.ArrVolume, anStart(p), anStart(p + 1) - 1, fSize, nUnit, CSng(oDP.TickSize))
            aoLevels(p) = New List(Of Single)
            If bVolumeAtPrice Then
                Dim fUpper As Single, fLower As Single
                oProfile.MoneyZone(VALUE_AREA_PERCENT, fUpper, fLower)
                aoLevels(p).Add(fUpper)
                aoLevels(p).Add(fLower)
            Else
                aoLevels(p).Add(oProfile.ValueLine())
            End If
        Next

        For i = 0 To nNumRec - 1
            p = anPeriod(i)
            If i = anStart(p) Then
                oHolding.RemoveAll(Function(kv) kv.Value < p)
                Dim oGathered As New List(Of Single)
                For q = Math.Max(0, p - Math.Max(1, nConfluenceLookback)) To p - 1
                    oGathered.AddRange(aoLevels(q))
                Next
                Dim fBuffer As Single = fConfluenceBuffer * oDP.ATREx(i, Math.Max(1, nATRPeriods))
                For Each fLevel As Single In oGathered
                    Dim oNear As List(Of Single) = oGathered.FindAll(Function(f) Math.Abs(f - fLevel) <= fBuffer)
                    If oNear.Count >= nMinConfluence And oNear.Count > 0 Then
                        Dim fPrice As Single = oNear.Average()
                        ' Found again, a level holds anew from this period.
                        oHolding.RemoveAll(Function(kv) kv.Key = fPrice)
                        oHolding.Add(New KeyValuePair(Of Single, Integer)(fPrice, p + Math.Max(1, nLevelDuration) - 1))
                    End If
                Next
            End If

            For Each kv As KeyValuePair(Of Single, Integer) In oHolding
                If kv.Key >= oDP.Close(i) And (afUpper(i) = 0 Or kv.Key < afUpper(i)) Then afUpper(i) = kv.Key
                If kv.Key <= oDP.Close(i) And (afLower(i) = 0 Or kv.Key > afLower(i)) Then afLower(i) = kv.Key
            Next
        Next

        Return True
    End Function

End Module
