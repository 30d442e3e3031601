Option Strict On
Option Explicit On

''' <summary>
''' Commitments-of-traders net long position of a futures symbol, one value per bar. The series
''' carries it as its COT net-long calculation (COTDPBase.GetDPCalculation); a series without it
''' gives no values.
''' </summary>
Public Class CCOTNetLongs
    Inherits DravoNo.CIndicatorBase

    ''' <summary>The net longs the series carries, Nothing when it carries none for every bar.</summary>
    Friend Shared Function GetNetLongs(ByVal oDP As DravoNo.CNSDPBase) As Single()
        Dim oCOTDP As DravoNo.COTDPBase = TryCast(oDP, DravoNo.COTDPBase)
        If oCOTDP Is Nothing Then Return Nothing
        Dim afNetLongs() As Single = TryCast(oCOTDP.GetDPCalculation(DravoNo.enuDPCalculationType.enuDPCalculationTypeCOTNetLongData, DravoNo.enuTerm.enuTermNone, Nothing), Single())
        If afNetLongs Is Nothing OrElse afNetLongs.Length < oDP.NumRec Then Return Nothing
        Return afNetLongs
    End Function

    Public Overrides Sub Plot(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByVal oPlot As DravoNo.CSystemPlotExBase, ByVal oSignals As DravoNo.CVoteLineBase)
        Dim afValues() As Single = Nothing, afShort() As Single = Nothing
        If GetEntryFilterData(oDP, oIndicators, afValues, afShort, False) Then
            oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afValues, manLineColor(0), manLineStyle(0), manLineWidth(0), afValues, afValues)
        End If
    End Sub

    Public Overrides Function GetEntryFilterData(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Dim afNetLongs() As Single = GetNetLongs(oDP)
        bSeperateArrays = False
        If afNetLongs Is Nothing Then Return False
        afLongIndicator = CType(afNetLongs.Clone(), Single())
        afShortIndicator = afLongIndicator
        Return True
    End Function

End Class
