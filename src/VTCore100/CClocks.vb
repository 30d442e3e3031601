Imports DravoNo
Imports VTUtility100

''' <summary>
''' The leading-indicator clocks of the map (CWorld.Clocks), shown in a row beside the playback's
''' control. Once the map has a window, every second while the geometry server is enabled each
''' enabled clock is computed (and fires when its value enters a zone) and the map is drawn again
''' while a clock blinks. The map's clocks and the geometry server's flag are
''' kept in the [Clocks] section of the program's INI; each new clock's kind (indicator, periods
''' and zones) is also kept in the clocks' library, a folder of its name under Clocks beside the
''' program, from which Add Clocks adds a clock of that kind.
''' </summary>
Public Class CClocks

    Private Const CLOCKS_SECTION As String = "Clocks"
    Private Const CLOCK_FILE As String = "Clock.ini"

    Private ReadOnly mcolClocks As New List(Of CClock)
    Private WithEvents moTimer As New Timer With {.Interval = 1000}

    ''' <summary>The clock right-clicked last; Nothing when the click was beside the clocks.</summary>
    Public Property Selected() As CClock

    Public ReadOnly Property Items() As List(Of CClock)
        Get
            Return New List(Of CClock)(mcolClocks)
        End Get
    End Property

    ''' <summary>From now on the clocks are computed every second.</summary>
    Public Sub Initialize()
        moTimer.Start()
    End Sub

    Private Sub moTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles moTimer.Tick
        If modUtilityMain.goGlobals.GeometryServer Then Update()
    End Sub

    ''' <summary>
    ''' Whether the geometry server computes the clocks: the program's flag (goGlobals.GeometryServer)
    ''' that Enable and Disable Geometry Server set, in the Tools menu and in the clocks' popup; kept.
    ''' </summary>
    Public Property GeometryServer() As Boolean
        Get
            Return modUtilityMain.goGlobals.GeometryServer
        End Get
        Set(ByVal value As Boolean)
            modUtilityMain.goGlobals.GeometryServer = value
            Changed()
        End Set
    End Property

    ''' <summary>Computes the enabled clocks (those entering a zone fire); the map is drawn again while one blinks.</summary>
    Public Sub Update()
        Dim bBlinking As Boolean = False
        For Each oClock As CClock In mcolClocks
            oClock.Update()
            bBlinking = bBlinking OrElse oClock.Blinking()
        Next
        If bBlinking Then goUserInterface.Render()
    End Sub

    ''' <summary>Puts the clock on the map (and its kind in the clocks' library).</summary>
    Public Sub Add(ByVal oClock As CClock)
        mcolClocks.Add(oClock)
        Dim sFile As String = IO.Path.Combine(LibraryPath(), oClock.TemplateName, CLOCK_FILE)
        If Not IO.File.Exists(sFile) Then
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sFile))
            CIni.SaveStringToIni(sFile, "Clock", "Indicator", oClock.Indicator.ToString())
            CIni.SaveStringToIni(sFile, "Clock", "Periods", oClock.Periods.ToString())
            CIni.SaveStringToIni(sFile, "Clock", "Upper", oClock.Upper.ToString(Globalization.CultureInfo.InvariantCulture))
            CIni.SaveStringToIni(sFile, "Clock", "Lower", oClock.Lower.ToString(Globalization.CultureInfo.InvariantCulture))
        End If
        Changed()
    End Sub

    ''' <summary>A clock of the kind kept in the library's folder, on the symbol.</summary>
    Public Shared Function FromFolder(ByVal sFolder As String, ByVal sSymbol As String) As CClock
        Dim sFile As String = IO.Path.Combine(sFolder, CLOCK_FILE)
        Return New CClock With {.Symbol = sSymbol,
            .Indicator = CType([Enum].Parse(GetType(CClock.enuClockIndicator), CIni.LoadStringFromIni(sFile, "Clock", "Indicator", "RSI")), CClock.enuClockIndicator),
            .Periods = CInt(CIni.LoadStringFromIni(sFile, "Clock", "Periods", "14")),
            .Upper = Single.Parse(CIni.LoadStringFromIni(sFile, "Clock", "Upper", "70"), Globalization.CultureInfo.InvariantCulture),
            .Lower = Single.Parse(CIni.LoadStringFromIni(sFile, "Clock", "Lower", "30"), Globalization.CultureInfo.InvariantCulture)}
    End Function

    Public Sub Remove(ByVal oClock As CClock)
        mcolClocks.Remove(oClock)
        If Selected Is oClock Then Selected = Nothing
        Changed()
    End Sub

    ''' <summary>The folders of the clocks' library (Clocks beside the program), by name.</summary>
    Public Shared Function LibraryFolders() As List(Of String)
        If Not IO.Directory.Exists(LibraryPath()) Then Return New List(Of String)
        Return IO.Directory.GetDirectories(LibraryPath()).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase).ToList()
    End Function

    Private Shared Function LibraryPath() As String
        Return IO.Path.Combine(modAppUtils.AppPath, "Clocks")
    End Function

    ''' <summary>The clocks changed (added, removed, enabled, silenced, their options): they are kept and drawn.</summary>
    Public Sub Changed()
        Save()
        goUserInterface.Render()
    End Sub

    Public Sub Load()
        Dim oIni As New CIni(SettingsPath(), "INI")
        mcolClocks.Clear()
        For i As Integer = 1 To oIni.LoadData(CLOCKS_SECTION, "Clocks", 0)
            mcolClocks.Add(CClock.FromSettings(oIni.LoadData(CLOCKS_SECTION, "Clock" & i, String.Empty)))
        Next
        If modUtilityMain.goGlobals IsNot Nothing Then modUtilityMain.goGlobals.GeometryServer = oIni.LoadData(CLOCKS_SECTION, "GeometryServer", True)
        oIni.Dispose()
    End Sub

    Public Sub Save()
        Dim oIni As New CIni(SettingsPath(), "INI")
        oIni.DeleteSection(CLOCKS_SECTION)
        oIni.SaveData(CLOCKS_SECTION, "Clocks", mcolClocks.Count)
        If modUtilityMain.goGlobals IsNot Nothing Then oIni.SaveData(CLOCKS_SECTION, "GeometryServer", modUtilityMain.goGlobals.GeometryServer)
        For i As Integer = 1 To mcolClocks.Count
            oIni.SaveData(CLOCKS_SECTION, "Clock" & i, mcolClocks(i - 1).ToSettings())
        Next
        oIni.Dispose()
    End Sub

End Class
