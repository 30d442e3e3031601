Imports System.Reflection
Imports DravoNo
Imports VTUtility100

''' <summary>
''' The look of the world map (goUserInterface): every setting of the Map Properties dialog, kept in
''' the [Map] section of the program's INI. Render draws the map in the window that Initialize
''' gives (through CMapView).
''' </summary>
Public Class CUserInterface
    Implements IVTUserInterface

    Private Const MAP_SECTION As String = "Map"

    Private moView As CMapView
    Private manTranslateColors() As Integer
    Private mnPlaneRed As Byte = 255
    Private mnPlaneGreen As Byte = 255
    Private mnPlaneBlue As Byte = 255

    ''' <summary>Draws the map from now on into oWindow.</summary>
    Public Sub Initialize(ByVal oWindow As Control)
        moView = New CMapView(oWindow)
    End Sub

    Public Sub Render() Implements IVTUserInterface.Render
        If Not moView Is Nothing Then moView.Render()
    End Sub

    ''' <summary>Where the map shows its colour bar (the transform's control); empty before the map has a window.</summary>
    Public ReadOnly Property LegendBounds() As Drawing.Rectangle
        Get
            Return If(moView Is Nothing, Drawing.Rectangle.Empty, moView.LegendBounds)
        End Get
    End Property

    ''' <summary>Where the map shows the playback's control; empty before the map has a window and while it hides its playback feature.</summary>
    Public ReadOnly Property PlaybackBounds() As Drawing.Rectangle
        Get
            Return If(moView Is Nothing OrElse Not PlaybackFeature, Drawing.Rectangle.Empty, moView.PlaybackBounds)
        End Get
    End Property

    ''' <summary>Where the map shows its leading-indicator clocks; empty before the map has a window.</summary>
    Public ReadOnly Property ClocksBounds() As Drawing.Rectangle
        Get
            Return If(moView Is Nothing, Drawing.Rectangle.Empty, moView.ClocksBounds)
        End Get
    End Property

    ''' <summary>Where the map shows its nIndex'th clock; empty before the map has a window.</summary>
    Public Function ClockBounds(ByVal nIndex As Integer) As Drawing.Rectangle
        Return If(moView Is Nothing, Drawing.Rectangle.Empty, moView.ClockBounds(nIndex))
    End Function

    Friend ReadOnly Property TranslateColors() As Integer()
        Get
            Return manTranslateColors
        End Get
    End Property

    Public Sub SetTranslateColors(ByVal anColors() As Integer) Implements IVTUserInterface.SetTranslateColors
        manTranslateColors = anColors
    End Sub

    Public Sub PlaneGetColor(ByRef nRed As Byte, ByRef nGreen As Byte, ByRef nBlue As Byte) Implements IVTUserInterface.PlaneGetColor
        nRed = mnPlaneRed
        nGreen = mnPlaneGreen
        nBlue = mnPlaneBlue
    End Sub

    Public Sub PlaneSetColor(ByVal nRed As Byte, ByVal nGreen As Byte, ByVal nBlue As Byte) Implements IVTUserInterface.PlaneSetColor
        mnPlaneRed = nRed
        mnPlaneGreen = nGreen
        mnPlaneBlue = nBlue
    End Sub

    ''' <summary>
    ''' Reads every setting of the interface (a new instance's value where none is saved); the
    ''' floor colour is kept as one &amp;H00BBGGRR value, the debug colours are not kept.
    ''' </summary>
    Public Sub LoadUserPreferences() Implements IVTUserInterface.LoadUserPreferences
        Dim oDefaults As New CUserInterface
        Dim oIni As New CIni(SettingsPath(), "INI")
        For Each oProperty As PropertyInfo In KeptProperties()
            oProperty.SetValue(Me, oIni.LoadData(Of Object)(MAP_SECTION, oProperty.Name, oProperty.GetValue(oDefaults, Nothing)), Nothing)
        Next
        Dim nPlane As Integer = oIni.LoadData(MAP_SECTION, "PlaneColor", &HFFFFFF)
        PlaneSetColor(CByte(nPlane And &HFF), CByte((nPlane >> 8) And &HFF), CByte((nPlane >> 16) And &HFF))
        oIni.Dispose()
    End Sub

    Public Sub SaveUserPreferences() Implements IVTUserInterface.SaveUserPreferences
        Dim oIni As New CIni(SettingsPath(), "INI")
        For Each oProperty As PropertyInfo In KeptProperties()
            oIni.SaveData(MAP_SECTION, oProperty.Name, oProperty.GetValue(Me, Nothing))
        Next
        oIni.SaveData(MAP_SECTION, "PlaneColor", CInt(mnPlaneRed) Or (CInt(mnPlaneGreen) << 8) Or (CInt(mnPlaneBlue) << 16))
        oIni.Dispose()
    End Sub

    Private Shared Function KeptProperties() As IEnumerable(Of PropertyInfo)
        Return GetType(IVTUserInterface).GetProperties().Concat({GetType(CUserInterface).GetProperty("PlaybackFeature"), GetType(CUserInterface).GetProperty("PatternsFeature")}).Where(Function(p) p.Name <> "DisplayDebugColors")
    End Function

    ''' <summary>
    ''' View &gt; Reset: what the View menu shows (the playback and pattern features, the second
    ''' list) back to the values of a first start, kept; the map is drawn again.
    ''' </summary>
    Public Sub ResetView()
        Dim oDefaults As New CUserInterface
        PlaybackFeature = oDefaults.PlaybackFeature
        PatternsFeature = oDefaults.PatternsFeature
        FocusList2Visible = oDefaults.FocusList2Visible
        SaveUserPreferences()
        Render()
    End Sub

    ' The settings, at their values of a first start.
    Public Property TextColor() As Integer = &HFF000000 Implements IVTUserInterface.TextColor
    Public Property BackgroundColor() As Integer = &HFFFFFFFF Implements IVTUserInterface.BackgroundColor
    Public Property GridColor() As Integer = &HFF303030 Implements IVTUserInterface.GridColor
    Public Property ControlColor() As Integer = &HFFFFFFFF Implements IVTUserInterface.ControlColor
    Public Property ControlTextColor() As Integer = &HFF000000 Implements IVTUserInterface.ControlTextColor
    Public Property SectorColor() As Integer = &HFF808080 Implements IVTUserInterface.SectorColor
    Public Property SectorBodyColor() As Integer = &HFF404040 Implements IVTUserInterface.SectorBodyColor
    Public Property SectorTextColor() As Integer = &HFFFFFFFF Implements IVTUserInterface.SectorTextColor
    Public Property LongSignalColor() As Integer = &HFF00FF00 Implements IVTUserInterface.LongSignalColor
    Public Property ShortSignalColor() As Integer = &HFF0000FF Implements IVTUserInterface.ShortSignalColor
    Public Property D3DAmbientLight() As Integer = &H404040 Implements IVTUserInterface.D3DAmbientLight

    Public Property Opaqueness() As Single = 0.8! Implements IVTUserInterface.Opaqueness
    Public Property PlaneOpaqueness() As Single = 0.0! Implements IVTUserInterface.PlaneOpaqueness
    Public Property GroupOpaqueness() As Single = 0.2! Implements IVTUserInterface.GroupOpaqueness
    Public Property ChartBookOpaqueness() As Single = 0.8! Implements IVTUserInterface.ChartBookOpaqueness

    Public Property DisplayWorldGrid() As Boolean = True Implements IVTUserInterface.DisplayWorldGrid
    Public Property DisplayDebugColors() As Boolean Implements IVTUserInterface.DisplayDebugColors
    Public Property TextVisible() As Boolean = True Implements IVTUserInterface.TextVisible
    Public Property MouseInfoEnabled() As Boolean = True Implements IVTUserInterface.MouseInfoEnabled
    Public Property DisplayTooltips() As Boolean = True Implements IVTUserInterface.DisplayTooltips
    Public Property AutoSortPlateCylinders() As Boolean = True Implements IVTUserInterface.AutoSortPlateCylinders
    Public Property DisplayNewSignals() As Boolean = True Implements IVTUserInterface.DisplayNewSignals
    Public Property DisplayReinforcedSignals() As Boolean Implements IVTUserInterface.DisplayReinforcedSignals
    Public Property DisplayInTradeSignals() As Boolean Implements IVTUserInterface.DisplayInTradeSignals
    Public Property DisplayExitSignals() As Boolean Implements IVTUserInterface.DisplayExitSignals
    Public Property BackgroundImageEnabled() As Boolean Implements IVTUserInterface.BackgroundImageEnabled
    Public Property NumBlinkSeconds() As Integer = 60 Implements IVTUserInterface.NumBlinkSeconds

    Public Property ControlTexture() As String = String.Empty Implements IVTUserInterface.ControlTexture
    Public Property BackgroundImage() As String = String.Empty Implements IVTUserInterface.BackgroundImage
    Public Property CylinderShape() As Integer = 0 Implements IVTUserInterface.CylinderShape
    Public Property GroupShape() As Integer = 4 Implements IVTUserInterface.GroupShape

    Public Property MaxRadius() As Single = 20 Implements IVTUserInterface.MaxRadius
    Public Property GroupSpacingX() As Single = 20 Implements IVTUserInterface.GroupSpacingX
    Public Property GroupSpacingY() As Single = 20 Implements IVTUserInterface.GroupSpacingY
    Public Property SectorPlacement() As enuSectorPlacement = enuSectorPlacement.enuAuto Implements IVTUserInterface.SectorPlacement
    Public Property SectorMaxRows() As Integer = 3 Implements IVTUserInterface.SectorMaxRows
    Public Property SectorMaxCols() As Integer = 3 Implements IVTUserInterface.SectorMaxCols
    Public Property FocusListGroupsOnly() As Boolean = False Implements IVTUserInterface.FocusListGroupsOnly
    Public Property FocusList2Visible() As Boolean = True Implements IVTUserInterface.FocusList2Visible
    Public Property FocusList2GroupsOnly() As Boolean = False Implements IVTUserInterface.FocusList2GroupsOnly
    ''' <summary>Whether the map shows its playback feature and the patterns found on its symbols (View menu).</summary>
    Public Property PlaybackFeature() As Boolean = True
    Public Property PatternsFeature() As Boolean = True

End Class
