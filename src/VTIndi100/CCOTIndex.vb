Option Strict On
Option Explicit On

''' <summary>
''' COT index: where the net long position stands in its range over the last Periods bars
''' (ParameterValue 0), 0 at the lowest and 100 at the highest.
''' </summary>
Public Class CCOTIndex
    Inherits DravoNo.CIndicatorBase

    ''' <summary>
    ''' Nothing is drawn when the series carries no net longs or a range step fails; otherwise the
    ''' one array is passed as the values and for both further series arguments.
    ''' </summary>
    Public Overrides Sub Plot(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByVal oPlot As DravoNo.CSystemPlotExBase, ByVal oSignals As DravoNo.CVoteLineBase)
        Dim afValues() As Single = Nothing, afShort() As Single = Nothing
        If GetEntryFilterData(oDP, oIndicators, afValues, afShort, False) Then
            oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afValues, manLineColor(0), manLineStyle(0), manLineWidth(0), afValues, afValues)
        End If
    End Sub

    Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
        ' Periods below 1 would make indHighestHigh and indLowestLow fail, so the index could
        ' never be computed.
        If ParameterValue(0) < 1 Then
            sErrorDescription = "Periods cannot be less than one (1)."
            Return False
        End If
        Return True
    End Function

    Public Overrides Function GetEntryFilterData(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Dim afNetLongs() As Single = CCOTNetLongs.GetNetLongs(oDP)
        Dim afHighest() As Single = Nothing, afLowest() As Single = Nothing
        Dim nPeriods As Integer = CInt(ParameterValue(0))
        bSeperateArrays = False
        If afNetLongs Is Nothing Then Return False
        ' NumRec is passed as the end index; the library clamps it to the last bar.
        If Not oIndicators.indHighestHigh(0, oDP.NumRec, afNetLongs, nPeriods, afHighest) Then Return False
        If Not oIndicators.indLowestLow(0, oDP.NumRec, afNetLongs, nPeriods, afLowest) Then Return False
        ReDim afLongIndicator(oDP.NumRec - 1)
        ' Bars before the first full window keep 0, as do bars whose range is flat (highest equal
        ' to lowest). Example: highest 500, lowest 100, net long 300 gives 100 × 200 / 400 = 50.
        For i As Integer = nPeriods - 1 To oDP.NumRec - 1
            If afHighest(i) > afLowest(i) Then afLongIndicator(i) = 100 * (afNetLongs(i) - afLowest(i)) / (afHighest(i) - afLowest(i))
        Next
        ' Long and short sides share one array, so a change made through either shows in both.
        afShortIndicator = afLongIndicator
        Return True
    End Function

End Class
