Imports System.Drawing
Imports DravoNo
Imports VTUtility100

''' <summary>
''' A chart's colours and fonts as the plots on it read them: the colours of text and of the option
''' profit curves (ARGB), the chevrons' font, and the display settings (INSDisplaySettings) kept in
''' the program's settings, section by section, with the caller's default where none is kept.
''' </summary>
Public Class CChartTemplate
    Implements INSDisplaySettings

    Public Property ColorText() As Integer = Color.Black.ToArgb()
    Public Property ColorOptionCurveGain() As Integer = Color.Green.ToArgb()
    Public Property ColorOptionCurveBreakeven() As Integer = Color.Goldenrod.ToArgb()
    Public Property ColorOptionCurveLoss() As Integer = Color.Red.ToArgb()
    Public Property ChevronFont() As stdole.Font = New CChartFont(New Font(FontFamily.GenericSansSerif, 8.0!))

    Public Function GetDisplaySettings() As INSDisplaySettings
        Return Me
    End Function

    Private Shared Function Setting(Of T)(ByVal sSection As String, ByVal sItem As String, ByVal oDefault As T) As T
        Dim oIni As New CIni(SettingsPath(), "INI")
        Setting = oIni.LoadData(sSection, sItem, oDefault)
        oIni.Dispose()
    End Function

    Public Function LineWidth(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineWidth As Short) As Short Implements INSDisplaySettings.LineWidth
        Return Setting(sSection, sItem & " Width", nDefaultLineWidth)
    End Function

    Public Function LineColor(ByVal sSection As String, ByVal sItem As String, ByVal lDefaultColor As Integer) As Integer Implements INSDisplaySettings.LineColor
        Return Setting(sSection, sItem, lDefaultColor)
    End Function

    Public Function LineStyle(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineStyle As enuLineStyle) As enuLineStyle Implements INSDisplaySettings.LineStyle
        Return CType(Setting(sSection, sItem & " Style", CInt(nDefaultLineStyle)), enuLineStyle)
    End Function

End Class
