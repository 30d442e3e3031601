Imports System.Drawing
Imports DravoNo
Imports VTUtility100

''' <summary>
''' The world map (goWorld): sectors, each with groups, each with symbols, laid out by the map's
''' settings (goUserInterface). The map is kept in the [World] section of the program's INI.
''' </summary>
Public Class CWorld
    Implements IWorld

    Private Const WORLD_SECTION As String = "World"
    ''' <summary>The space around the world and inside a sector's edge, and the height of its name.</summary>
    Private Const MARGIN As Integer = 10
    Private Const SECTOR_HEADER As Integer = 20
    ''' <summary>The least room inside a sector, so that an empty one can be seen and clicked.</summary>
    Private Const SECTOR_LEAST As Integer = 80

    Public ReadOnly Property Sectors() As New List(Of CSector)
    ''' <summary>The chart book, shown beside the world.</summary>
    Public ReadOnly Property Book() As New CBook
    ''' <summary>The area that the last layout covers.</summary>
    Public Property Bounds() As Rectangle

    ''' <summary>What the last HitTest found: the sector, the group in it and the symbol on the group.</summary>
    Public Property SelectedSector() As CSector
    Public Property SelectedGroup() As CGroup
    Public Property SelectedSymbol() As String

    Public Function AddSector(ByVal sName As String) As CSector
        Dim oSector As New CSector(sName)
        Sectors.Add(oSector)
        Return oSector
    End Function

    ''' <summary>
    ''' Lays out the world again: the sectors in a square, each sector's groups in the rows and
    ''' columns that SectorPlacement asks for, GroupSpacingX/Y apart (a group placed by hand at its
    ''' Location, the sector large enough to hold it), each group's cylinders (of MaxRadius) in a
    ''' square on its plate. With bRefresh the map is drawn again.
    ''' </summary>
    Public Sub UpdateWorld(ByVal bRefresh As Boolean) Implements IWorld.UpdateWorld
        Dim aoSectorSizes As New List(Of Size)
        For Each oSector As CSector In Sectors
            Dim aoGroupSizes As List(Of Size) = oSector.Groups.Select(Function(g) g.PlateSize()).ToList()
            Dim oInside As Size
            Dim aoPlaces As List(Of Point) = Arrange(aoGroupSizes, GroupColumns(aoGroupSizes.Count), CInt(goUserInterface.GroupSpacingX), CInt(goUserInterface.GroupSpacingY), oInside)
            For i As Integer = 0 To oSector.Groups.Count - 1
                oSector.Groups(i).Bounds = New Rectangle(If(oSector.Groups(i).Location, aoPlaces(i)), aoGroupSizes(i))
                oInside = New Size(Math.Max(oInside.Width, oSector.Groups(i).Bounds.Right), Math.Max(oInside.Height, oSector.Groups(i).Bounds.Bottom))
            Next
            oSector.Bounds = New Rectangle(0, 0, Math.Max(oInside.Width, SECTOR_LEAST) + 2 * MARGIN, Math.Max(oInside.Height, SECTOR_LEAST) + SECTOR_HEADER + MARGIN)
            aoSectorSizes.Add(oSector.Bounds.Size)
        Next
        Dim oWorldSize As Size
        Dim aoSectorPlaces As List(Of Point) = Arrange(aoSectorSizes, CInt(Math.Ceiling(Math.Sqrt(Sectors.Count))), MARGIN, MARGIN, oWorldSize)
        For i As Integer = 0 To Sectors.Count - 1
            Dim oSector As CSector = Sectors(i)
            Dim oCorner As New Point(aoSectorPlaces(i).X + MARGIN, aoSectorPlaces(i).Y + MARGIN)
            oSector.Bounds = New Rectangle(oCorner, oSector.Bounds.Size)
            For Each oGroup As CGroup In oSector.Groups
                oGroup.Bounds = New Rectangle(oGroup.Bounds.X + oCorner.X + MARGIN, oGroup.Bounds.Y + oCorner.Y + SECTOR_HEADER, oGroup.Bounds.Width, oGroup.Bounds.Height)
            Next
        Next
        Bounds = New Rectangle(0, 0, oWorldSize.Width + 2 * MARGIN, oWorldSize.Height + 2 * MARGIN)
        Book.Layout(Bounds.Right, MARGIN)
        If bRefresh Then goUserInterface.Render()
    End Sub

    ''' <summary>The number of columns of groups in a sector of nGroups that SectorPlacement asks for.</summary>
    Private Function GroupColumns(ByVal nGroups As Integer) As Integer
        nGroups = Math.Max(nGroups, 1)
        Select Case goUserInterface.SectorPlacement
            Case enuSectorPlacement.enuMaxCols
                Return Math.Max(1, Math.Min(nGroups, goUserInterface.SectorMaxCols))
            Case enuSectorPlacement.enuMaxRows
                Return CInt(Math.Ceiling(nGroups / Math.Max(1, Math.Min(nGroups, goUserInterface.SectorMaxRows))))
            Case Else
                Return CInt(Math.Ceiling(Math.Sqrt(nGroups)))
        End Select
    End Function

    ''' <summary>
    ''' Places boxes of aoSizes in rows of nCols from (0, 0), nSpaceX and nSpaceY apart: a column is
    ''' as wide as its widest box, a row as high as its highest. oTotal is the size of them all.
    ''' </summary>
    Private Shared Function Arrange(ByVal aoSizes As List(Of Size), ByVal nCols As Integer, ByVal nSpaceX As Integer, ByVal nSpaceY As Integer, ByRef oTotal As Size) As List(Of Point)
        nCols = Math.Max(nCols, 1)
        Dim nRows As Integer = CInt(Math.Ceiling(aoSizes.Count / nCols))
        Dim anWidth(nCols - 1) As Integer
        Dim anHeight(Math.Max(nRows, 1) - 1) As Integer
        For i As Integer = 0 To aoSizes.Count - 1
            anWidth(i Mod nCols) = Math.Max(anWidth(i Mod nCols), aoSizes(i).Width)
            anHeight(i \ nCols) = Math.Max(anHeight(i \ nCols), aoSizes(i).Height)
        Next
        oTotal = New Size(anWidth.Sum() + (nCols - 1) * nSpaceX, anHeight.Sum() + Math.Max(nRows - 1, 0) * nSpaceY)
        Return Enumerable.Range(0, aoSizes.Count).Select(Function(i) New Point(anWidth.Take(i Mod nCols).Sum() + (i Mod nCols) * nSpaceX, anHeight.Take(i \ nCols).Sum() + (i \ nCols) * nSpaceY)).ToList()
    End Function

    ''' <summary>
    ''' Selects the sector, group and symbol at (nX, nY) (Nothing where there is none), for the map's
    ''' popup menus; False where there is no sector.
    ''' </summary>
    Public Function HitTest(ByVal nX As Integer, ByVal nY As Integer) As Boolean
        SelectedSector = Sectors.FirstOrDefault(Function(s) s.Bounds.Contains(nX, nY))
        SelectedGroup = Nothing
        SelectedSymbol = Nothing
        If SelectedSector Is Nothing Then Return False
        SelectedGroup = SelectedSector.Groups.FirstOrDefault(Function(g) g.Bounds.Contains(nX, nY))
        If SelectedGroup Is Nothing Then Return True
        Dim asCylinders As List(Of String) = SelectedGroup.Cylinders()
        For i As Integer = 0 To asCylinders.Count - 1
            If SelectedGroup.CylinderBounds(i).Contains(nX, nY) Then SelectedSymbol = asCylinders(i)
        Next
        Return True
    End Function

    ''' <summary>Reads the saved map; a first start makes (and keeps) a world of one default sector.</summary>
    Public Sub Load()
        Dim oIni As New CIni(SettingsPath(), "INI")
        Sectors.Clear()
        For i As Integer = 1 To oIni.LoadData(WORLD_SECTION, "Sectors", 0)
            Dim oSector As CSector = AddSector(oIni.LoadData(WORLD_SECTION, "Sector" & i, String.Empty))
            For j As Integer = 1 To oIni.LoadData(WORLD_SECTION, "Sector" & i & " Groups", 0)
                Dim oGroup As CGroup = oSector.AddGroup(oIni.LoadData(WORLD_SECTION, "Sector" & i & " Group" & j, String.Empty))
                Dim sSymbols As String = oIni.LoadData(WORLD_SECTION, "Sector" & i & " Group" & j & " Symbols", String.Empty)
                If sSymbols.Length > 0 Then oGroup.Symbols.AddRange(sSymbols.Split(","c))
                oGroup.Location = ParseLocation(oIni.LoadData(WORLD_SECTION, "Sector" & i & " Group" & j & " Location", String.Empty))
            Next
        Next
        oIni.Dispose()
        Book.Load()
        If Sectors.Count = 0 Then
            AddSector(modLocalize.TL("Default"))
            Save()
        End If
    End Sub

    Public Sub Save()
        Dim oIni As New CIni(SettingsPath(), "INI")
        oIni.DeleteSection(WORLD_SECTION)
        oIni.SaveData(WORLD_SECTION, "Sectors", Sectors.Count)
        For i As Integer = 1 To Sectors.Count
            Dim oSector As CSector = Sectors(i - 1)
            oIni.SaveData(WORLD_SECTION, "Sector" & i, oSector.Name)
            oIni.SaveData(WORLD_SECTION, "Sector" & i & " Groups", oSector.Groups.Count)
            For j As Integer = 1 To oSector.Groups.Count
                oIni.SaveData(WORLD_SECTION, "Sector" & i & " Group" & j, oSector.Groups(j - 1).Name)
                oIni.SaveData(WORLD_SECTION, "Sector" & i & " Group" & j & " Symbols", String.Join(",", oSector.Groups(j - 1).Symbols))
                If oSector.Groups(j - 1).Location.HasValue Then oIni.SaveData(WORLD_SECTION, "Sector" & i & " Group" & j & " Location", FormatLocation(oSector.Groups(j - 1).Location.Value))
            Next
        Next
        oIni.Dispose()
    End Sub

End Class
