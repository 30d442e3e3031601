''' <summary>
''' A group of the world map: a plate with its name on top and one cylinder (of the map's MaxRadius)
''' per symbol, in a square below it.
''' </summary>
Public Class CGroup

    ''' <summary>The height of the plate's name.</summary>
    Friend Const LINE_HEIGHT As Integer = 14

    Public Property Name() As String
    Public ReadOnly Property Symbols() As New List(Of String)
    ''' <summary>
    ''' Where the user placed the plate in its sector (from the top left of the sector's inside);
    ''' Nothing while the automatic layout places it.
    ''' </summary>
    Public Property Location() As Drawing.Point?
    ''' <summary>Where the last layout (CWorld.UpdateWorld) put the plate.</summary>
    Public Property Bounds() As Drawing.Rectangle

    Public Sub New(ByVal sName As String)
        Name = sName
    End Sub

    ''' <summary>The symbols in their order on the plate: sorted while the plates sort themselves.</summary>
    Public Function Cylinders() As List(Of String)
        Dim asCylinders As New List(Of String)(Symbols)
        If goUserInterface.AutoSortPlateCylinders Then asCylinders.Sort(StringComparer.OrdinalIgnoreCase)
        Return asCylinders
    End Function

    Private Function Columns() As Integer
        Return Math.Max(1, CInt(Math.Ceiling(Math.Sqrt(Symbols.Count))))
    End Function

    Private Function CylinderSize() As Integer
        Return 2 * CInt(goUserInterface.MaxRadius)
    End Function

    ''' <summary>The size of the plate: its name's line and its square of cylinders (room for one at least).</summary>
    Public Function PlateSize() As Drawing.Size
        Dim nRows As Integer = Math.Max(1, CInt(Math.Ceiling(Symbols.Count / Columns())))
        Return New Drawing.Size(Math.Max(Columns() * CylinderSize(), 4 * LINE_HEIGHT), LINE_HEIGHT + nRows * CylinderSize())
    End Function

    ''' <summary>Where the plate holds its nIndex'th cylinder.</summary>
    Public Function CylinderBounds(ByVal nIndex As Integer) As Drawing.Rectangle
        Return New Drawing.Rectangle(Bounds.X + (nIndex Mod Columns()) * CylinderSize(), Bounds.Y + LINE_HEIGHT + (nIndex \ Columns()) * CylinderSize(), CylinderSize(), CylinderSize())
    End Function

End Class
