Option Strict On
Option Explicit On

''' <summary>
''' Seasonal tendency of a symbol from its own daily bars: for each bar, the average over the
''' earlier years in the series of the percent change from the year's first close to the last
''' close on or before the same day of the year. Bars without an earlier year get 0.
''' </summary>
Public Class CSeasonalityIndicator
    Inherits DravoNo.CIndicatorBase

    Public Overrides Sub Plot(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByVal oPlot As DravoNo.CSystemPlotExBase, ByVal oSignals As DravoNo.CVoteLineBase)
        Dim afValues() As Single = Nothing, afShort() As Single = Nothing
        If GetEntryFilterData(oDP, oIndicators, afValues, afShort, False) Then
            oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afValues, manLineColor(0), manLineStyle(0), manLineWidth(0), afValues, afValues)
        End If
    End Sub

    Public Overrides Function GetEntryFilterData(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Dim adDate() As Date = oDP.ArrDate
        Dim afClose() As Single = oDP.ArrClose
        bSeperateArrays = False
        If oDP.NumRec = 0 Then Return False

        ' Year-to-date change of every bar, and where each year starts.
        Dim afYTD(oDP.NumRec - 1) As Single
        Dim colYearStart As New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To oDP.NumRec - 1
            If Not colYearStart.ContainsKey(adDate(i).Year) Then colYearStart.Add(adDate(i).Year, i)
            Dim fFirst As Single = afClose(colYearStart(adDate(i).Year))
            If fFirst > 0 Then afYTD(i) = 100 * (afClose(i) - fFirst) / fFirst
        Next

        ' For each year, the last bar of that year on or before each day of the year (-1 for none),
        ' carried forward over the days without a bar. A bar counts for a day only when it and every
        ' bar of the year before it fall on or before that day, as if the dates were in order.
        Dim colLastByDay As New Dictionary(Of Integer, Integer())
        For Each nYear As Integer In colYearStart.Keys
            Dim anLast(366) As Integer
            For d As Integer = 0 To 366
                anLast(d) = -1
            Next
            Dim nMaxDay As Integer = 0
            For k As Integer = colYearStart(nYear) To oDP.NumRec - 1
                If adDate(k).Year <> nYear Then Exit For
                nMaxDay = Math.Max(nMaxDay, adDate(k).DayOfYear)
                anLast(nMaxDay) = k
            Next
            For d As Integer = 1 To 366
                If anLast(d) < 0 Then anLast(d) = anLast(d - 1)
            Next
            colLastByDay.Add(nYear, anLast)
        Next

        ReDim afLongIndicator(oDP.NumRec - 1)
        For i As Integer = 0 To oDP.NumRec - 1
            Dim dSum As Double = 0
            Dim nYears As Integer = 0
            For Each nYear As Integer In colYearStart.Keys
                If nYear >= adDate(i).Year Then Continue For
                Dim nRec As Integer = colLastByDay(nYear)(adDate(i).DayOfYear)
                If nRec >= 0 Then
                    dSum += afYTD(nRec)
                    nYears += 1
                End If
            Next
            If nYears > 0 Then afLongIndicator(i) = CSng(dSum / nYears)
        Next
        afShortIndicator = afLongIndicator
        Return True
    End Function

End Class
