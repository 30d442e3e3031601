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
    ''' <summary>The grid view of the map's symbols, shown under the map.</summary>
    Public ReadOnly Property Grid() As New CMapGrid
    ''' <summary>The playback, which moves the bar that the map shows.</summary>
    Public ReadOnly Property Playback() As New CPlayback(Me)
    ''' <summary>How a symbol's change becomes its colour on the map.</summary>
    Public ReadOnly Property TransformMultiplier() As New CTransformMultiplier
    ''' <summary>The leading-indicator clocks, shown beside the playback's control.</summary>
    Public ReadOnly Property Clocks() As New CClocks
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
        Grid.Refresh()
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
        Grid.Load()
        Playback.Load()
        TransformMultiplier.Load()
        Clocks.Load()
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

    ' ---- the sectors, groups and symbols as the map's popups change them ----

    ''' <summary>The world changed: it is kept, laid out again and drawn.</summary>
    Private Sub Changed()
        Save()
        UpdateWorld(True)
    End Sub

    ''' <summary>The sector takes the name; an empty name changes nothing.</summary>
    Public Sub RenameSector(ByVal oSector As CSector, ByVal sName As String)
        If String.IsNullOrWhiteSpace(sName) Then Return
        oSector.Name = sName.Trim()
        Changed()
    End Sub

    ''' <summary>Removes the sector with its groups; the last one gives way to the default sector of a first start.</summary>
    Public Sub DeleteSector(ByVal oSector As CSector)
        Sectors.Remove(oSector)
        If SelectedSector Is oSector Then ClearSelection()
        If Sectors.Count = 0 Then AddSector(modLocalize.TL("Default"))
        Changed()
    End Sub

    ''' <summary>A new group of the symbols in the sector; Nothing (and no group) when the name is empty.</summary>
    Public Function AddGroup(ByVal oSector As CSector, ByVal sName As String, ByVal asSymbols As IEnumerable(Of String)) As CGroup
        If String.IsNullOrWhiteSpace(sName) Then Return Nothing
        AddGroup = oSector.AddGroup(sName.Trim())
        AddGroup.Symbols.AddRange(asSymbols.Select(Function(s) s.Trim()).Where(Function(s) s.Length > 0).Distinct(StringComparer.OrdinalIgnoreCase))
        Changed()
    End Function

    ''' <summary>The group takes the name; an empty name changes nothing.</summary>
    Public Sub RenameGroup(ByVal oGroup As CGroup, ByVal sName As String)
        If String.IsNullOrWhiteSpace(sName) Then Return
        oGroup.Name = sName.Trim()
        Changed()
    End Sub

    ''' <summary>Takes the group off its sector.</summary>
    Public Sub RemoveGroup(ByVal oGroup As CGroup)
        For Each oSector As CSector In Sectors
            oSector.Groups.Remove(oGroup)
        Next
        If SelectedGroup Is oGroup Then ClearSelection()
        Changed()
    End Sub

    ''' <summary>Takes the symbol off the group.</summary>
    Public Sub RemoveSymbol(ByVal oGroup As CGroup, ByVal sSymbol As String)
        oGroup.Symbols.Remove(sSymbol)
        If SelectedGroup Is oGroup AndAlso SelectedSymbol = sSymbol Then SelectedSymbol = Nothing
        Changed()
    End Sub

    ''' <summary>Selects the first group on the map that holds the symbol, and the symbol on it; False where none does.</summary>
    Public Function FindSymbol(ByVal sSymbol As String) As Boolean
        For Each oSector As CSector In Sectors
            For Each oGroup As CGroup In oSector.Groups
                Dim sFound As String = oGroup.Symbols.FirstOrDefault(Function(s) String.Equals(s, sSymbol.Trim(), StringComparison.OrdinalIgnoreCase))
                If sFound Is Nothing Then Continue For
                SelectedSector = oSector
                SelectedGroup = oGroup
                SelectedSymbol = sFound
                goUserInterface.Render()
                Return True
            Next
        Next
        Return False
    End Function

    Private Sub ClearSelection()
        SelectedSector = Nothing
        SelectedGroup = Nothing
        SelectedSymbol = Nothing
    End Sub

    ''' <summary>Every symbol on the map, each once, in the order of the sectors and groups.</summary>
    Public Function AllSymbols() As List(Of String)
        Return Sectors.SelectMany(Function(s) s.Groups).SelectMany(Function(g) g.Symbols).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
    End Function

    ''' <summary>
    ''' The symbol as the data manager knows it (a US stock where the symbol says no more) and the
    ''' program's main period (daily where none is set); False when the data has no bars for it.
    ''' </summary>
    Friend Shared Function ResolveSymbol(ByVal sSymbol As String, ByRef tResolved As tSymbol, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short) As Boolean
        Dim tSymbol As tSymbol, tRef As tSymbol
        tSymbol.sSymbol = sSymbol
        tSymbol.nSymbolType = enuSymbolType.enuSymbolTypeInvalid
        tRef.sCountry = "US"
        tRef.nSymbolType = enuSymbolType.enuSymbolTypeStock
        If Not VTProcess100.modMain.goDPMgr.ResolveSymbol(tSymbol, tRef, tResolved) Then Return False
        nPeriodicity = enuPeriodicity.enuPeriodDaily
        nCompression = 1
        If modUtilityMain.goGlobals IsNot Nothing AndAlso modUtilityMain.goGlobals.MainCompression > 0 Then
            nPeriodicity = modUtilityMain.goGlobals.MainPeriodicity
            nCompression = modUtilityMain.goGlobals.MainCompression
        End If
        Return True
    End Function

    ''' <summary>The data manager reads the symbol's bars from the feed again; the book's charts of the symbol take them.</summary>
    Public Sub ReloadData(ByVal sSymbol As String)
        Dim tResolved As tSymbol, nPeriodicity As enuPeriodicity, nCompression As Short
        If Not ResolveSymbol(sSymbol, tResolved, nPeriodicity, nCompression) Then Return
        VTProcess100.modMain.goDPMgr.ReloadDataObject(tResolved.sSymbol, tResolved.sCountry, tResolved.sExchange, tResolved.nSymbolType)
        For Each oChart As CChart In Book.Pages.SelectMany(Function(p) p.Charts).Where(Function(c) String.Equals(c.Symbol, tResolved.sSymbol, StringComparison.OrdinalIgnoreCase))
            oChart.LoadData()
            If oChart.Window IsNot Nothing Then oChart.Window.Invalidate()
        Next
    End Sub

    ''' <summary>The symbol's record where the data manager holds it (its data is loaded); Nothing where it does not.</summary>
    Public Shared Function LoadedRecord(ByVal sSymbol As String) As IOTRTData
        Dim tResolved As tSymbol, nPeriodicity As enuPeriodicity, nCompression As Short
        If Not ResolveSymbol(sSymbol, tResolved, nPeriodicity, nCompression) Then Return Nothing
        If Not VTProcess100.modMain.goDPMgr.ContainsDataObject(tResolved.sSymbol, tResolved.sCountry, tResolved.sExchange, tResolved.nSymbolType) Then Return Nothing
        Return VTProcess100.modMain.goDPMgr.GetDataObject(tResolved.sSymbol, tResolved.sCountry, tResolved.sExchange, tResolved.nSymbolType)
    End Function

    ''' <summary>
    ''' The change in percent of the symbol's close at the playback's bar (its last bar while the
    ''' playback is stopped) from the bar before; Nothing where its data is not loaded or has no bar before.
    ''' </summary>
    Public Function SymbolChange(ByVal sSymbol As String) As Single?
        If LoadedRecord(sSymbol) Is Nothing Then Return Nothing
        Dim oDP As CNSDPBase = SymbolData(sSymbol)
        If oDP Is Nothing Then Return Nothing
        Dim nRec As Integer = If(Playback.CurrentDate.HasValue, oDP.FindRecordByDate(Playback.CurrentDate.Value), oDP.NumRec - 1)
        If nRec < 1 OrElse oDP.Close(nRec - 1) = 0 Then Return Nothing
        Return 100.0F * (oDP.Close(nRec) - oDP.Close(nRec - 1)) / oDP.Close(nRec - 1)
    End Function

    ''' <summary>
    ''' The symbol and the nCount symbols of the data feed whose closes correlate best with its
    ''' closes over its last nBars bars (on the dates both have bars), best first; Nothing when the
    ''' symbol has no bars.
    ''' </summary>
    Public Shared Function CorrelatedSymbols(ByVal sSymbol As String, ByVal nCount As Integer, ByVal nBars As Integer) As List(Of String)
        Dim oBase As CNSDPBase = SymbolData(sSymbol)
        If oBase Is Nothing OrElse oBase.NumRec = 0 Then Return Nothing
        Dim nFirst As Integer = Math.Max(0, oBase.NumRec - nBars)
        Dim colCorrelations As New List(Of KeyValuePair(Of String, Single))
        For Each sOther As String In VTProcess100.modMain.goDataServer.Symbols()
            If String.Equals(sOther, sSymbol, StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim oOther As CNSDPBase = SymbolData(sOther)
            If oOther Is Nothing Then Continue For
            Dim afBase As New List(Of Single), afOther As New List(Of Single)
            For nRec As Integer = nFirst To oBase.NumRec - 1
                Dim nOther As Integer = oOther.FindRecordByDate(oBase.Date(nRec))
                If nOther < 0 OrElse oOther.Date(nOther) <> oBase.Date(nRec) Then Continue For
                afBase.Add(oBase.Close(nRec))
                afOther.Add(oOther.Close(nOther))
            Next
            Dim afValues() As Single = Nothing
            If afBase.Count < 3 OrElse Not modUtilityMain.goOTUtility.IndicatorLib.indCorrelation(0, afBase.Count - 1, afBase.ToArray(), afOther.ToArray(), afBase.Count, afValues) Then Continue For
            colCorrelations.Add(New KeyValuePair(Of String, Single)(sOther, afValues(afBase.Count - 1)))
        Next
        CorrelatedSymbols = New List(Of String) From {sSymbol}
        CorrelatedSymbols.AddRange(colCorrelations.OrderByDescending(Function(o) o.Value).Take(nCount).Select(Function(o) o.Key))
    End Function

    ''' <summary>The open position in the symbol of the default broker's default account; Nothing where there is none.</summary>
    Public Shared Function Position(ByVal sSymbol As String) As IPosition
        Dim oBroker As IBrokerManager = modUtilityMain.goBrokerManager
        If oBroker Is Nothing OrElse oBroker.DefaultBroker Is Nothing OrElse oBroker.DefaultBroker.DefaultAccount Is Nothing Then Return Nothing
        Return oBroker.DefaultBroker.OpenPositionCollection.SubPositionsByAccount(oBroker.DefaultBroker.DefaultAccount.AccountName).FirstOrDefault(Function(p) String.Equals(p.Symbol, sSymbol, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The symbol's bars from the data manager at the program's main period, as the chart book reads them; Nothing when the data has none.</summary>
    Public Shared Function SymbolData(ByVal sSymbol As String) As CNSDPBase
        Dim tResolved As tSymbol, nPeriodicity As enuPeriodicity, nCompression As Short
        If Not ResolveSymbol(sSymbol, tResolved, nPeriodicity, nCompression) Then Return Nothing
        Return VTProcess100.modMain.goDPMgr.GetDP(tResolved.sSymbol, tResolved.sCountry, tResolved.sExchange, tResolved.nSymbolType, nPeriodicity, nCompression)
    End Function

End Class
