Imports DravoNo
Imports VTUtility100

''' <summary>
''' The map's grid view (CWorld.Grid): a table under the map with a line for each symbol on the map
''' and the columns that the grid's popup menu shows or hides. The quote columns (name, exchange,
''' last price, the open, high, low, close and volume of the bar the map shows, the number of bars
''' to it and the average true range) are filled from the data manager for the symbols whose data
''' is loaded, the position column with the quantity held in the default account; the columns of
''' the analysis (patterns, setups, indicators, strategies,
''' the back- and forward-test figures and the time frames) stay empty, as nothing in the program
''' computes them for the grid.
''' The shown columns and the captions of the time frames are kept in the [Map Grid] section of
''' the program's INI.
''' </summary>
Public Class CMapGrid

    Private Const GRID_SECTION As String = "Map Grid"
    Private Const SYMBOL_COLUMN As String = "Symbol"

    ''' <summary>The columns in their order, each by the key that its item of the popup gives it.</summary>
    Public Shared ReadOnly Columns() As String = {"Name", "Exchange", "LastPrice", "Open", "High", "Low", "Close", "Volume", "Bars", "ATR", "Adv",
        "Above", "Below", "Body", "Roof", "LeadingComp", "Pattern", "PatternName", "Setup", "Position", "Indicator", "StrategyName",
        "LTime1", "LTime2", "LTime3", "LTime4", "LTime5", "LTime6", "LTime7", "STime1", "STime2", "STime3", "STime4", "STime5", "STime6", "STime7",
        "BTNT", "BTNL", "BTNS", "BTHR", "BTAPR", "BTProf", "FTNT", "FTNL", "FTNS", "FTHR", "FTAPR", "FTProf"}
    Private Shared ReadOnly masDefaultShown() As String = {"LastPrice", "Open", "High", "Low", "Close", "Volume"}

    Private ReadOnly mcolShown As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolCaptions As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private moView As DataGridView

    ''' <summary>The column of the header right-clicked last (which Remove hides).</summary>
    Public Property RightClickedColumn() As String

    ''' <summary>The table, under the map in oParent from now on; Nothing before.</summary>
    Public ReadOnly Property View() As DataGridView
        Get
            Return moView
        End Get
    End Property

    Public Sub Initialize(ByVal oParent As Control)
        moView = New DataGridView With {.Name = "MapGrid", .Dock = DockStyle.Bottom, .Height = 150, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        moView.Columns.Add(SYMBOL_COLUMN, modLocalize.TL(SYMBOL_COLUMN))
        For Each sKey As String In Columns
            moView.Columns.Add(sKey, Caption(sKey))
        Next
        oParent.Controls.Add(moView)
        ShowColumns()
        Refresh()
    End Sub

    ''' <summary>The column's header: the caption its time frame was given, else its own.</summary>
    Public Function Caption(ByVal sKey As String) As String
        Dim sCaption As String = Nothing
        If mcolCaptions.TryGetValue(sKey, sCaption) Then Return sCaption
        Select Case sKey
            Case "LastPrice" : Return modLocalize.TL("Last Price")
            Case "LeadingComp" : Return modLocalize.TL("Leading Comp")
            Case "PatternName" : Return modLocalize.TL("Pattern Name")
            Case "StrategyName" : Return modLocalize.TL("Strategy Name")
            Case "BTProf" : Return modLocalize.TL("BT Prof")
            Case "FTProf" : Return modLocalize.TL("FT Prof")
            Case Else : Return modLocalize.TL(sKey)
        End Select
    End Function

    Public Function IsShown(ByVal sKey As String) As Boolean
        Return mcolShown.Contains(sKey)
    End Function

    ''' <summary>Shows the column where it is hidden, else hides it; sCaption, where given, becomes its header.</summary>
    Public Sub ToggleColumn(ByVal sKey As String, Optional ByVal sCaption As String = Nothing)
        If Not String.IsNullOrEmpty(sCaption) Then mcolCaptions(sKey) = sCaption
        If Not mcolShown.Remove(sKey) Then mcolShown.Add(sKey)
        Changed()
    End Sub

    Public Sub HideColumn(ByVal sKey As String)
        mcolShown.Remove(sKey)
        Changed()
    End Sub

    Private Sub Changed()
        Save()
        ShowColumns()
        Refresh()
    End Sub

    Private Sub ShowColumns()
        If moView Is Nothing Then Return
        For Each sKey As String In Columns
            moView.Columns(sKey).Visible = IsShown(sKey)
            moView.Columns(sKey).HeaderText = Caption(sKey)
        Next
    End Sub

    ''' <summary>A line for each symbol on the map, with the values of its loaded data.</summary>
    Public Sub Refresh()
        Dim oWorld As CWorld = TryCast(modUtilityMain.goWorld, CWorld)
        If moView Is Nothing OrElse oWorld Is Nothing Then Return
        moView.Rows.Clear()
        For Each sSymbol As String In oWorld.AllSymbols()
            Dim aoValues As New List(Of Object) From {sSymbol}
            Dim oRecord As IOTRTData = CWorld.LoadedRecord(sSymbol)
            For Each sKey As String In Columns
                aoValues.Add(If(oRecord Is Nothing OrElse Not IsShown(sKey), Nothing, Value(oRecord, sKey)))
            Next
            moView.Rows.Add(aoValues.ToArray())
        Next
    End Sub

    ''' <summary>The column's value for the symbol: its quote, or its bar at the map's period that the map shows (the playback's, else the last).</summary>
    Private Shared Function Value(ByVal oRecord As IOTRTData, ByVal sKey As String) As Object
        Dim oDP As CNSDPBase = CWorld.SymbolData(oRecord.Symbol)
        Dim oPlayback As CPlayback = CType(modUtilityMain.goWorld, CWorld).Playback
        Dim nLast As Integer = If(oDP Is Nothing, -1, If(oPlayback.CurrentDate.HasValue, oDP.FindRecordByDate(oPlayback.CurrentDate.Value), oDP.NumRec - 1))
        Dim dTime As Date
        Select Case sKey
            Case "Name" : Return oRecord.Name
            Case "Exchange" : Return oRecord.Exchange
            Case "LastPrice" : Return CSng(VTProcess100.modMain.goDPMgr.GetRTFieldValueEx(oRecord, enuField.enuFieldLast, True, dTime))
            Case "Bars" : Return nLast + 1
            Case "Position"
                Dim oPosition As IPosition = CWorld.Position(oRecord.Symbol)
                Return If(oPosition Is Nothing, Nothing, CObj(oPosition.AggregateQuantity))
        End Select
        If nLast < 0 Then Return Nothing
        Select Case sKey
            Case "Open" : Return oDP.Open(nLast)
            Case "High" : Return oDP.High(nLast)
            Case "Low" : Return oDP.Low(nLast)
            Case "Close" : Return oDP.Close(nLast)
            Case "Volume" : Return oDP.Volume(nLast)
            Case "ATR" : Return oDP.ATR(nLast)
            Case Else : Return Nothing
        End Select
    End Function

    Public Sub Load()
        Dim oIni As New CIni(SettingsPath(), "INI")
        mcolShown.Clear()
        mcolShown.UnionWith(oIni.LoadData(GRID_SECTION, "Columns", String.Join(",", masDefaultShown)).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))
        mcolCaptions.Clear()
        For Each sKey As String In Columns.Where(Function(k) k.Contains("Time"))
            Dim sCaption As String = oIni.LoadData(GRID_SECTION, sKey, String.Empty)
            If sCaption.Length > 0 Then mcolCaptions(sKey) = sCaption
        Next
        oIni.Dispose()
        ShowColumns()
    End Sub

    Public Sub Save()
        Dim oIni As New CIni(SettingsPath(), "INI")
        oIni.SaveData(GRID_SECTION, "Columns", String.Join(",", Columns.Where(AddressOf IsShown)))
        For Each oCaption As KeyValuePair(Of String, String) In mcolCaptions
            oIni.SaveData(GRID_SECTION, oCaption.Key, oCaption.Value)
        Next
        oIni.Dispose()
    End Sub

End Class
