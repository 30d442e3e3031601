Imports DravoNo
Imports VTUtility100

''' <summary>
''' The map's playback (CWorld.Playback): it moves the map's current bar over the dates of the bars
''' of the map's symbols, a bar every Interval milliseconds while it plays; paused, the bar holds;
''' stopped, the map shows the symbols' last bars again. In lab mode (goGlobals.LabModeBegin) the
''' current bar is the lab's market date (what OT_Now gives), the playback starts at the lab's start
''' date and goes no further than its end date. The interval and the bookmarked dates are kept in
''' the [Playback] section of the program's INI.
''' </summary>
Public Class CPlayback

    Public Enum enuPlaybackState
        Stopped
        Playing
        Paused
    End Enum

    Private Const PLAYBACK_SECTION As String = "Playback"

    Private ReadOnly moWorld As CWorld
    Private WithEvents moTimer As New Timer
    Private madDates As New List(Of Date)
    Private mnIndex As Integer = -1

    Public Sub New(ByVal oWorld As CWorld)
        moWorld = oWorld
        moTimer.Interval = 1000
    End Sub

    Public ReadOnly Property State() As enuPlaybackState
        Get
            If moTimer.Enabled Then Return enuPlaybackState.Playing
            Return If(mnIndex < 0, enuPlaybackState.Stopped, enuPlaybackState.Paused)
        End Get
    End Property

    ''' <summary>The date of the bar the map shows; Nothing while the playback is stopped.</summary>
    Public ReadOnly Property CurrentDate() As Date?
        Get
            If mnIndex < 0 Then Return Nothing
            Return madDates(mnIndex)
        End Get
    End Property

    ''' <summary>Milliseconds from one bar to the next while the playback plays.</summary>
    Public Property Interval() As Integer
        Get
            Return moTimer.Interval
        End Get
        Set(ByVal value As Integer)
            moTimer.Interval = Math.Max(1, value)
        End Set
    End Property

    ''' <summary>The bookmarked dates (Bookmarks), in order.</summary>
    Public ReadOnly Property Bookmarks() As New List(Of Date)

    ''' <summary>
    ''' Plays on from the current bar; stopped, from the first bar of the data (in lab mode, the lab's
    ''' start date). False when the map's symbols have no bars.
    ''' </summary>
    Public Function Play() As Boolean
        If mnIndex < 0 Then
            madDates = DataDates()
            If madDates.Count = 0 Then Return False
            mnIndex = 0
            If modUtilityMain.goGlobals.LabModeBegin Then mnIndex = Math.Max(0, madDates.FindLastIndex(Function(d) d <= modUtilityMain.goGlobals.LabModeStartDate))
            Changed()
        End If
        moTimer.Start()
        goUserInterface.Render()
        Return True
    End Function

    Public Sub Pause()
        moTimer.Stop()
        goUserInterface.Render()
    End Sub

    Public Sub [Stop]()
        moTimer.Stop()
        mnIndex = -1
        Changed()
    End Sub

    ''' <summary>Holds the map at the last bar at or before dDate (the first bar where there is none before); False when there are no bars.</summary>
    Public Function GoToDate(ByVal dDate As Date) As Boolean
        moTimer.Stop()
        madDates = DataDates()
        If madDates.Count = 0 Then Return False
        mnIndex = Math.Max(0, madDates.FindLastIndex(Function(d) d <= dDate))
        Changed()
        Return True
    End Function

    ''' <summary>The next bar; at the last one the playback pauses.</summary>
    Private Sub moTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles moTimer.Tick
        If mnIndex + 1 >= madDates.Count Then
            Pause()
            Return
        End If
        mnIndex += 1
        Changed()
    End Sub

    ''' <summary>The dates of the bars of the map's symbols, each once in order (in lab mode to its end date).</summary>
    Private Function DataDates() As List(Of Date)
        Dim colDates As New SortedSet(Of Date)
        For Each sSymbol As String In moWorld.AllSymbols()
            Dim oDP As CNSDPBase = CWorld.SymbolData(sSymbol)
            If oDP IsNot Nothing Then colDates.UnionWith(oDP.ArrDate.Take(oDP.NumRec))
        Next
        If modUtilityMain.goGlobals.LabModeBegin AndAlso modUtilityMain.goGlobals.LabModeEndDataDate <> Nothing Then
            Return colDates.Where(Function(d) d <= modUtilityMain.goGlobals.LabModeEndDataDate).ToList()
        End If
        Return colDates.ToList()
    End Function

    ''' <summary>The bar moved: in lab mode it is the lab's market date; the map and its grid show it.</summary>
    Private Sub Changed()
        If modUtilityMain.goGlobals.LabModeBegin AndAlso mnIndex >= 0 Then modUtilityMain.goGlobals.LabMarketDate = madDates(mnIndex)
        moWorld.Grid.Refresh()
        goUserInterface.Render()
    End Sub

    Public Sub Load()
        Dim oIni As New CIni(SettingsPath(), "INI")
        Interval = oIni.LoadData(PLAYBACK_SECTION, "Interval", 1000)
        Bookmarks.Clear()
        For Each sDate As String In oIni.LoadData(PLAYBACK_SECTION, "Bookmarks", String.Empty).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Bookmarks.Add(Date.ParseExact(sDate, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))
        Next
        oIni.Dispose()
    End Sub

    Public Sub Save()
        Dim oIni As New CIni(SettingsPath(), "INI")
        oIni.SaveData(PLAYBACK_SECTION, "Interval", Interval)
        oIni.SaveData(PLAYBACK_SECTION, "Bookmarks", String.Join(",", Bookmarks.Select(Function(d) d.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))))
        oIni.Dispose()
    End Sub

End Class
