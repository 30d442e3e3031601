Option Strict Off
Option Explicit On

Imports DravoNo

''' <summary>
''' What the money zone, value line and volume-at-price indicators share: their parameters and
''' GetEntryFilterData over modMoneyZone. Parameters 0-3 are always Size, Unit
''' (enuMoneyZoneUnit), Lookback EOD and Lookback RT. The others: Periods (the completed periods
''' profiled, 1 the last one) at 4; in Money Zone Two, Boundary (enuMoneyZoneBoundaries) at 4,
''' Value Area % at 5 and the hidden Periods last, at 6. The developing indicators have only 0-3.
''' </summary>
Public MustInherit Class CMoneyZoneIndicator
    Inherits DravoNo.CIndicatorBase

    Private ReadOnly mnOutput As enuMZOutput
    Private ReadOnly mbDeveloping As Boolean
    Private ReadOnly mbMoneyZoneTwo As Boolean

    Protected Sub New(ByVal nOutput As enuMZOutput, ByVal bDeveloping As Boolean, ByVal bMoneyZoneTwo As Boolean)
        mnOutput = nOutput
        mbDeveloping = bDeveloping
        mbMoneyZoneTwo = bMoneyZoneTwo
        If bDeveloping Then
            ReDim mafParamValue(3)
        ElseIf bMoneyZoneTwo Then
            ReDim mafParamValue(6)
            mafParamValue(5) = VALUE_AREA_PERCENT
            mafParamValue(6) = 1
        Else
            ReDim mafParamValue(4)
            mafParamValue(4) = 1
        End If
    End Sub

    ''' <summary>
    ''' The money zone's bands and the value line over the price bars, from the first bar that has
    ''' them; the volume at price in its own pane.
    ''' </summary>
    Public Overrides Sub Plot(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByVal oPlot As DravoNo.CSystemPlotExBase, ByVal oSignals As DravoNo.CVoteLineBase)
        Dim afUpper() As Single = Nothing, afLower() As Single = Nothing
        Dim bSeperateArrays As Boolean

        If Not GetEntryFilterData(oDP, oIndicators, afUpper, afLower, bSeperateArrays) Then Exit Sub

        If mnOutput = enuMZOutput.enuMZVolumeAtPrice Then
            oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afUpper, System.Drawing.ColorTranslator.ToWin32(LineColor(0)), LineStyle(0), LineWidth(0), afUpper, afUpper)
            Exit Sub
        End If

        Dim nStart As Integer = Array.FindIndex(afUpper, Function(f) f <> 0)
        If nStart < 0 Then Exit Sub
        oPlot.PlotPriceIndicator(nStart, oDP.NumRec - 1, afUpper, System.Drawing.ColorTranslator.ToWin32(LineColor(0)), LineStyle(0), LineWidth(0))
        If bSeperateArrays Then
            oPlot.PlotPriceIndicator(nStart, oDP.NumRec - 1, afLower, System.Drawing.ColorTranslator.ToWin32(LineColor(1)), LineStyle(1), LineWidth(1))
        End If
    End Sub

    ''' <summary>
    ''' The money zone's upper band goes to longs and its lower band to shorts; the single-line
    ''' indicators give the same values to both.
    ''' </summary>
    Public Overrides Function GetEntryFilterData(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Dim bDone As Boolean
        GetEntryFilterData = GetEntryFilterDataWithStartRec(oDP, 0, oIndicators, afLongIndicator, afShortIndicator, bDone)
        bSeperateArrays = (mnOutput = enuMZOutput.enuMZMoneyZone)
    End Function

    ''' <summary>
    ''' As GetEntryFilterData, from bar nStartRec on (earlier bars stay 0); bDone tells that the
    ''' levels were worked out to the last bar.
    ''' </summary>
    Public Function GetEntryFilterDataWithStartRec(ByVal oDP As DravoNo.CNSDPBase, ByVal nStartRec As Integer, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bDone As Boolean) As Boolean
        Dim nBoundary As enuMoneyZoneBoundaries = enuMoneyZoneBoundaries.enuDefault
        Dim fPercent As Single = VALUE_AREA_PERCENT
        Dim nPeriods As Integer = 1

        If Not mbDeveloping Then
            nPeriods = CInt(mafParamValue(mafParamValue.Length - 1))
            If mbMoneyZoneTwo Then
                nBoundary = CInt(mafParamValue(4))
                fPercent = mafParamValue(5)
            End If
        End If

        bDone = CalculateLevels(mnOutput, mbDeveloping, oDP.NumRec, oDP.ArrHigh, oDP.ArrLow, oDP.ArrClose, oDP.ArrVolume, oDP.ArrDate, oDP.TickSize, _
            mafParamValue(0), CInt(mafParamValue(1)), CInt(mafParamValue(2)), CInt(mafParamValue(3)), nBoundary, nPeriods, fPercent, nStartRec, _
            afLongIndicator, afShortIndicator)
        Return bDone
    End Function

End Class
