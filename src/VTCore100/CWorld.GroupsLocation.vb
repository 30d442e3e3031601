Imports System.Drawing
Imports System.Globalization
Imports VTUtility100

''' <summary>
''' The groups' location on the map: a group's plate moved by hand keeps its place in its sector;
''' the places of all groups are backed up to a file, restored from it, or given back to the
''' automatic layout.
''' </summary>
Partial Public Class CWorld

    ''' <summary>The section of a groups location file: one item "sector\group" = "x,y" per group.</summary>
    Private Const GROUPS_LOCATION_SECTION As String = "Groups Location"

    ''' <summary>A place as the settings and the groups location file keep it ("x,y").</summary>
    Private Shared Function FormatLocation(ByVal oPlace As Point) As String
        Return oPlace.X.ToString(CultureInfo.InvariantCulture) & "," & oPlace.Y.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The place that FormatLocation wrote; Nothing for an empty or unreadable text.</summary>
    Private Shared Function ParseLocation(ByVal sPlace As String) As Point?
        Dim asXY() As String = sPlace.Split(","c)
        Dim nX, nY As Integer
        If asXY.Length <> 2 OrElse Not Integer.TryParse(asXY(0), NumberStyles.Integer, CultureInfo.InvariantCulture, nX) OrElse Not Integer.TryParse(asXY(1), NumberStyles.Integer, CultureInfo.InvariantCulture, nY) Then Return Nothing
        Return New Point(nX, nY)
    End Function

    Private Function SectorOf(ByVal oGroup As CGroup) As CSector
        Return Sectors.First(Function(s) s.Groups.Contains(oGroup))
    End Function

    ''' <summary>Where a point of the map is inside the group's sector (from the top left of its inside).</summary>
    Private Function InsidePlace(ByVal oGroup As CGroup, ByVal oPoint As Point) As Point
        Dim oSector As CSector = SectorOf(oGroup)
        Return New Point(oPoint.X - oSector.Bounds.X - MARGIN, oPoint.Y - oSector.Bounds.Y - SECTOR_HEADER)
    End Function

    ''' <summary>
    ''' The group's plate with its top left at oPlace of the map (kept inside its sector): the group
    ''' keeps that place from now on, and the world is laid out and drawn again (Save keeps it).
    ''' </summary>
    Public Sub MoveGroup(ByVal oGroup As CGroup, ByVal oPlace As Point)
        Dim oInside As Point = InsidePlace(oGroup, oPlace)
        oGroup.Location = New Point(Math.Max(0, oInside.X), Math.Max(0, oInside.Y))
        UpdateWorld(True)
    End Sub

    ''' <summary>Writes the place of every group in its sector, as the map shows it now, to the file sFile (made anew).</summary>
    Public Sub BackupGroupsLocation(ByVal sFile As String)
        IO.File.Delete(sFile)
        For Each oSector As CSector In Sectors
            For Each oGroup As CGroup In oSector.Groups
                CIni.SaveStringToIni(sFile, GROUPS_LOCATION_SECTION, oSector.Name & "\" & oGroup.Name, FormatLocation(InsidePlace(oGroup, oGroup.Bounds.Location)))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each group that the file sFile names (by its sector and its name) takes the place written
    ''' there; the map is laid out, drawn and kept. Gives the number of groups placed.
    ''' </summary>
    Public Function RestoreGroupsLocation(ByVal sFile As String) As Integer
        For Each oSector As CSector In Sectors
            For Each oGroup As CGroup In oSector.Groups
                Dim oPlace As Point? = ParseLocation(CIni.LoadStringFromIni(sFile, GROUPS_LOCATION_SECTION, oSector.Name & "\" & oGroup.Name, String.Empty))
                If Not oPlace.HasValue Then Continue For
                oGroup.Location = oPlace
                RestoreGroupsLocation += 1
            Next
        Next
        UpdateWorld(True)
        Save()
    End Function

    ''' <summary>Every group back to the automatic layout; the map is laid out, drawn and kept.</summary>
    Public Sub ResetGroupsLocation()
        For Each oGroup As CGroup In Sectors.SelectMany(Function(s) s.Groups)
            oGroup.Location = Nothing
        Next
        UpdateWorld(True)
        Save()
    End Sub

End Class
