Imports System.Runtime.InteropServices

''' <summary>
''' The look of the world map: its colours (stored as &amp;HAABBGGRR), opacities, shapes, display
''' flags and the placement of its sectors and groups, kept in the program's settings.
''' </summary>
<Guid(IVTUserInterface_GUID)> _
Public Interface IVTUserInterface

    ''' <summary>Draws the map again with the current settings.</summary>
    Sub Render()
    ''' <summary>Reads the saved settings (the defaults where none are saved).</summary>
    Sub LoadUserPreferences()
    ''' <summary>Keeps the current settings for the next start.</summary>
    Sub SaveUserPreferences()
    ''' <summary>The colour bar (from CalculateContinuousColorBar) that values are drawn in.</summary>
    Sub SetTranslateColors(ByVal anColors() As Integer)
    Sub PlaneGetColor(ByRef nRed As Byte, ByRef nGreen As Byte, ByRef nBlue As Byte)
    Sub PlaneSetColor(ByVal nRed As Byte, ByVal nGreen As Byte, ByVal nBlue As Byte)

    Property TextColor() As Integer
    Property BackgroundColor() As Integer
    Property GridColor() As Integer
    Property ControlColor() As Integer
    Property ControlTextColor() As Integer
    Property SectorColor() As Integer
    Property SectorBodyColor() As Integer
    Property SectorTextColor() As Integer
    Property LongSignalColor() As Integer
    Property ShortSignalColor() As Integer
    Property D3DAmbientLight() As Integer

    Property Opaqueness() As Single
    Property PlaneOpaqueness() As Single
    Property GroupOpaqueness() As Single
    Property ChartBookOpaqueness() As Single

    Property DisplayWorldGrid() As Boolean
    Property DisplayDebugColors() As Boolean
    Property TextVisible() As Boolean
    Property MouseInfoEnabled() As Boolean
    Property DisplayTooltips() As Boolean
    Property AutoSortPlateCylinders() As Boolean
    Property DisplayNewSignals() As Boolean
    Property DisplayReinforcedSignals() As Boolean
    Property DisplayInTradeSignals() As Boolean
    Property DisplayExitSignals() As Boolean
    Property BackgroundImageEnabled() As Boolean
    Property NumBlinkSeconds() As Integer

    Property ControlTexture() As String
    Property BackgroundImage() As String
    ''' <summary>The number of sides of a symbol's cylinder and of a group's plate (0: round).</summary>
    Property CylinderShape() As Integer
    Property GroupShape() As Integer

    Property MaxRadius() As Single
    Property GroupSpacingX() As Single
    Property GroupSpacingY() As Single
    Property SectorPlacement() As enuSectorPlacement
    Property SectorMaxRows() As Integer
    Property SectorMaxCols() As Integer

    ''' <summary>Whether the main focus list shows groups only, whether the second list is shown, and whether it shows groups only.</summary>
    Property FocusListGroupsOnly() As Boolean
    Property FocusList2Visible() As Boolean
    Property FocusList2GroupsOnly() As Boolean

End Interface
