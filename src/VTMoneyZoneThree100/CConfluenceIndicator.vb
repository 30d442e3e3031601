Option Strict Off
Option Explicit On

Imports DravoNo

''' <summary>
''' What the two confluence indicators share: their ten parameters, in the order VTLanguage100 passes them
''' (Size, Unit, Lookback EOD, Lookback RT, Boundary, ATR Periods, Confluence Lookback,
''' Confluence Buffer, Min Confluence, Level Duration), and GetEntryFilterData over modConfluence:
''' the upper line goes to longs, the lower to shorts.
''' </summary>
Public MustInherit Class CConfluenceIndicator
    Inherits DravoNo.CIndicatorBase

    Private ReadOnly mbVolumeAtPrice As Boolean

    Protected Sub New(ByVal bVolumeAtPrice As Boolean)
        mbVolumeAtPrice = bVolumeAtPrice
        ReDim mafParamValue(9)
    End Sub

    ''' <summary>The upper and lower confluence lines over the price bars, each from its first level.</summary>
    Public Overrides Sub Plot(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByVal oPlot As DravoNo.CSystemPlotExBase, ByVal oSignals As DravoNo.CVoteLineBase)
        Dim aafLines(1)() As Single
        Dim bSeperateArrays As Boolean

        If Not GetEntryFilterData(oDP, oIndicators, aafLines(0), aafLines(1), bSeperateArrays) Then Exit Sub

        For nLine As Integer = 0 To 1
            Dim nStart As Integer = Array.FindIndex(aafLines(nLine), Function(f) f <> 0)
            If nStart >= 0 Then
                oPlot.PlotPriceIndicator(nStart, oDP.NumRec - 1, aafLines(nLine), System.Drawing.ColorTranslator.ToWin32(LineColor(nLine)), LineStyle(nLine), LineWidth(nLine))
            End If
        Next
    End Sub

    Public Overrides Function GetEntryFilterData(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        GetEntryFilterData = CalculateConfluence(mbVolumeAtPrice, oDP, _
            mafParamValue(0), CInt(mafParamValue(1)), CInt(mafParamValue(2)), CInt(mafParamValue(3)), CInt(mafParamValue(4)), _
            CInt(mafParamValue(5)), CInt(mafParamValue(6)), mafParamValue(7), CInt(mafParamValue(8)), CInt(mafParamValue(9)), _
            afLongIndicator, afShortIndicator)
        bSeperateArrays = True
    End Function

End Class
