Imports DravoNo
Imports VTUtility100

''' <summary>
''' A focus list of the map (View &gt; List, View &gt; List 2): the symbols that the program's
''' analysis finds with a long signal or pattern in the program's period (the main list), or with a
''' short one (the second list), each with its signal and pattern; in groups mode
''' (FocusListGroupsOnly, FocusList2GroupsOnly) the map's groups that hold them. The list follows the
''' analysis while it is open; the second list's being open is the setting FocusList2Visible.
''' </summary>
Public Class frmSymbolList
    Inherits frmBase
    Implements INSAnalyzeNotify

    Private ReadOnly mbSecond As Boolean
    Private ReadOnly lvwList As New ListView With {.Name = "lvwList", .Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    ''' <summary>The main list, or with bSecond the second list.</summary>
    Public Sub New(ByVal bSecond As Boolean)
        mbSecond = bSecond
        Text = modLocalize.TL(If(bSecond, "Second list", "Main list"))
        Size = New Drawing.Size(320, 300)
        Controls.Add(lvwList)
    End Sub

    Public ReadOnly Property IsSecondList() As Boolean
        Get
            Return mbSecond
        End Get
    End Property

    Private ReadOnly Property GroupsOnly() As Boolean
        Get
            Return If(mbSecond, goUserInterface.FocusList2GroupsOnly, goUserInterface.FocusListGroupsOnly)
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If mbSecond Then SetSecondListVisible(True)
        FillList()
        If Not VTProcess100.modMain.goAnalyzeServer Is Nothing Then VTProcess100.modMain.goAnalyzeServer.Notify(Me)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If Not VTProcess100.modMain.goAnalyzeServer Is Nothing Then VTProcess100.modMain.goAnalyzeServer.UnNotify(Me)
        If mbSecond Then SetSecondListVisible(False)
        MyBase.OnFormClosed(e)
    End Sub

    Private Shared Sub SetSecondListVisible(ByVal bVisible As Boolean)
        goUserInterface.FocusList2Visible = bVisible
        goUserInterface.SaveUserPreferences()
    End Sub

    ''' <summary>The rows of the list as the analysis has them now: symbol, signal and pattern, or group, sector and symbols.</summary>
    Public Sub FillList()
        Dim atLong() As tSymbol = Nothing, atShort() As tSymbol = Nothing
        Dim anLongSignals() As enuSignals = Nothing, anShortSignals() As enuSignals = Nothing
        Dim anLongPatterns() As enuPatternDirection = Nothing, anShortPatterns() As enuPatternDirection = Nothing
        Dim bOnlyPattern As Boolean
        modUtilityMain.goOTUtility.GetCurrentSignalsAndPatterns(atLong, anLongSignals, anLongPatterns, atShort, anShortSignals, anShortPatterns, bOnlyPattern)
        Dim atSymbols() As tSymbol = If(mbSecond, atShort, atLong)
        Dim anSignals() As enuSignals = If(mbSecond, anShortSignals, anLongSignals)
        Dim anPatterns() As enuPatternDirection = If(mbSecond, anShortPatterns, anLongPatterns)

        lvwList.BeginUpdate()
        lvwList.Items.Clear()
        lvwList.Columns.Clear()
        If GroupsOnly Then
            lvwList.Columns.Add(modLocalize.TL("Group"), 100)
            lvwList.Columns.Add(modLocalize.TL("Sector"), 80)
            lvwList.Columns.Add(modLocalize.TL("Symbols"), 120)
            Dim oWorld As CWorld = TryCast(modUtilityMain.goWorld, CWorld)
            If Not oWorld Is Nothing Then
                For Each oSector As CSector In oWorld.Sectors
                    For Each oGroup As CGroup In oSector.Groups
                        Dim asHeld() As String = atSymbols.Select(Function(t) t.sSymbol).Where(Function(s) oGroup.Symbols.Contains(s, StringComparer.OrdinalIgnoreCase)).ToArray()
                        If asHeld.Length > 0 Then lvwList.Items.Add(New ListViewItem({oGroup.Name, oSector.Name, String.Join(", ", asHeld)}))
                    Next
                Next
            End If
        Else
            lvwList.Columns.Add(modLocalize.TL("Symbol"), 80)
            lvwList.Columns.Add(modLocalize.TL("Signal"), 100)
            lvwList.Columns.Add(modLocalize.TL("Pattern"), 100)
            For i As Integer = 0 To atSymbols.Length - 1
                lvwList.Items.Add(New ListViewItem({atSymbols(i).sSymbol, anSignals(i).ToString().Replace("enuSignals", ""), If(anPatterns(i) = enuPatternDirection.enuNone, String.Empty, modLocalize.TL(If(mbSecond, "Short", "Long")))}))
            Next
        End If
        lvwList.EndUpdate()
    End Sub

    ''' <summary>The rows shown, each as its columns' texts.</summary>
    Public Function Rows() As List(Of String())
        Return lvwList.Items.Cast(Of ListViewItem).Select(Function(o) o.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(c) c.Text).ToArray()).ToList()
    End Function

    ''' <summary>The analysis found something new: the list is filled again on the window's thread.</summary>
    Private Sub Refill()
        If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(New MethodInvoker(AddressOf FillList))
    End Sub

    Private ReadOnly Property Name_() As String Implements INSAnalyzeNotify.Name
        Get
            Return Text
        End Get
    End Property

    Private Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentOP As Integer, ByVal nPreviousOP As Integer, ByVal nEnumCurrentSignal As enuSignals, ByVal nEnumPreviousSignal As enuSignals) Implements INSAnalyzeNotify.NotifyVote
        Refill()
    End Sub

    Private Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef atPatterns() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern
        Refill()
    End Sub

    Private Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle
    End Sub

End Class
