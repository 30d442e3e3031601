Imports DravoNo

''' <summary>
''' A chart's template: the colours and fonts it draws with (text, option curve gain, break-even
''' and loss, the trade plan chevrons) and its display settings (line colours, widths and styles
''' by section and item, each read with the default its caller gives until one is set).
''' Colours are OLE colours, as the chart's drawing surface takes them.
''' </summary>
Public Class CChartTemplate
    Implements INSDisplaySettings

    Private ReadOnly mcolSettings As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Property ColorText() As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black)
    Public Property ColorOptionCurveGain() As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Green)
    Public Property ColorOptionCurveBreakeven() As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Yellow)
    Public Property ColorOptionCurveLoss() As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red)
    Public Property ChevronFont() As Object = New System.Drawing.Font("Arial", 8.25F)

    Public Function GetDisplaySettings() As INSDisplaySettings
        Return Me
    End Function

    Private Function Setting(Of T)(ByVal sSection As String, ByVal sItem As String, ByVal sKind As String, ByVal oDefault As T) As T
        Dim oValue As Object = Nothing
        If mcolSettings.TryGetValue(sSection & "|" & sItem & "|" & sKind, oValue) Then Return CType(oValue, T)
        Return oDefault
    End Function

    ''' <summary>Sets a line's colour, width or style ("Color", "Width", "Style") for a section and item.</summary>
    Public Sub SetLineSetting(ByVal sSection As String, ByVal sItem As String, ByVal sKind As String, ByVal oValue As Object)
        mcolSettings(sSection & "|" & sItem & "|" & sKind) = oValue
    End Sub

    Public Function LineColor(ByVal sSection As String, ByVal sItem As String, ByVal lDefaultColor As Integer) As Integer Implements INSDisplaySettings.LineColor
        Return Setting(sSection, sItem, "Color", lDefaultColor)
    End Function

    Public Function LineWidth(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineWidth As Short) As Short Implements INSDisplaySettings.LineWidth
        Return Setting(sSection, sItem, "Width", nDefaultLineWidth)
    End Function

    Public Function LineStyle(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineStyle As enuLineStyle) As enuLineStyle Implements INSDisplaySettings.LineStyle
        Return Setting(sSection, sItem, "Style", nDefaultLineStyle)
    End Function

End Class
