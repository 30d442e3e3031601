Imports System.Drawing
Imports DravoNo
Imports VTUtility100

''' <summary>
''' A chart of one symbol in one periodicity and compression, on a page of the chart book (CPage):
''' its bars come from the program's data manager (VTProcess100.modMain.goDPMgr), it shows them in
''' its window (frmChart) on its picture (CChart.Picture.vb), and it is the graph manager of the
''' drawing objects added to it. Each paint and each mouse event of the window goes to those, to
''' the graphs that plug-ins keep for its symbol and period (CCoreLib), and to the broker manager's
''' trade-plan plots under the chart's ChartID.
''' </summary>
Partial Public Class CChart
    Implements IOTGraphManager, INSChart, IOTDataNotify

    Public Property ChartID() As String = Guid.NewGuid.ToString("N")
    Public Property Symbol() As String
    Public Property Country() As String
    Public Property Exchange() As String
    Public Property SymbolType() As enuSymbolType
    Public Property Periodicity() As enuPeriodicity
    Public Property Compression() As Short
    ''' <summary>The window's place in the main window's MDI area.</summary>
    Public Property Bounds() As Rectangle = New Rectangle(0, 0, 480, 320)
    ''' <summary>How many periods the chart's bars are shifted from the data's dates (0: none).</summary>
    Public Property AdjustDateOffset() As Integer

    Private moDP As CNSDPBase
    Private moWindow As frmChart
    Private ReadOnly mcolGraphs As New List(Of IOTGraph)
    ''' <summary>The graphs of the utility object that this chart has given its picture and data.</summary>
    Private ReadOnly mcolJoined As New HashSet(Of IOTGraph)
    Private ReadOnly mcolSystemPlots As New List(Of CSystemPlotExBase)
    Private moTradePlansPlot As CSystemPlotExBase
    Private mnGraphMode As enuPCDGraphMode
    Private moMenuEvents As INSChartMenuEvents

    ''' <summary>A chart of a symbol; its bars are read when it opens (LoadData).</summary>
    Public Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Symbol = sSymbol
        Country = sCountry
        Exchange = sExchange
        SymbolType = nSymbolType
        Periodicity = nPeriodicity
        Compression = nCompression
    End Sub

    ''' <summary>A chart of the bars oDP holds.</summary>
    Public Sub New(ByVal oDP As CNSDPBase)
        Me.New(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression)
        moDP = oDP
    End Sub

    ''' <summary>
    ''' A chart of a symbol of the map, with its bars, in the program's current period (daily while
    ''' none is set); the symbol's country, exchange and type as the data manager resolves it (a US
    ''' stock unless the data says otherwise). Nothing when the data has no bars for it.
    ''' </summary>
    Public Shared Function OfSymbol(ByVal sSymbol As String) As CChart
        Dim tResolved As tSymbol, nPeriodicity As enuPeriodicity, nCompression As Short
        If Not CWorld.ResolveSymbol(sSymbol, tResolved, nPeriodicity, nCompression) Then Return Nothing
        OfSymbol = New CChart(tResolved.sSymbol, tResolved.sCountry, tResolved.sExchange, tResolved.nSymbolType, nPeriodicity, nCompression)
        If Not OfSymbol.LoadData() Then Return Nothing
    End Function

    ''' <summary>Reads the chart's bars from the data manager; False when the data has none for its symbol.</summary>
    Public Function LoadData() As Boolean
        moDP = VTProcess100.modMain.goDPMgr.GetDP(Symbol, Country, Exchange, SymbolType, Periodicity, Compression)
        For Each oGraph As IOTGraph In mcolGraphs
            oGraph.Initialize(Me, Me, TryCast(moDP, COTDPBase))
        Next
        mcolJoined.Clear()
        SetDirty("LoadData")
        Return moDP IsNot Nothing
    End Function

    ''' <summary>The chart's bars; Nothing until they are read.</summary>
    Public ReadOnly Property Data() As CNSDPBase
        Get
            Return moDP
        End Get
    End Property

    ''' <summary>The chart's window; Nothing while the chart is not shown.</summary>
    Public ReadOnly Property Window() As frmChart
        Get
            Return moWindow
        End Get
    End Property

    ''' <summary>
    ''' Shows the chart in a window of oMdiParent at its place, with its bars; from now on it redraws
    ''' when its symbol's bars change and when the utility object asks.
    ''' </summary>
    Public Sub Open(ByVal oMdiParent As Form)
        If moWindow IsNot Nothing Then Return
        If moDP Is Nothing Then LoadData()
        moWindow = New frmChart(Me)
        moWindow.MdiParent = oMdiParent
        moWindow.StartPosition = FormStartPosition.Manual
        moWindow.Bounds = Bounds
        moWindow.Show()
        moWindow.Bounds = Bounds
        VTProcess100.modMain.goDPMgr.Notify(Symbol, Country, Exchange, SymbolType, Me)
        Dim oCoreLib As CCoreLib = TryCast(modUtilityMain.goOTUtility, CCoreLib)
        If oCoreLib IsNot Nothing Then oCoreLib.AddChart(Me)
    End Sub

    ''' <summary>Closes the chart's window (keeping its place in Bounds) and lets go of what Open set up.</summary>
    Public Sub Close()
        If moWindow Is Nothing Then Return
        Dim oWindow As frmChart = moWindow
        Closed()
        oWindow.Close()
    End Sub

    ''' <summary>The window is closing: the chart keeps its place, the trade-plan plots under its ID are destroyed.</summary>
    Friend Sub Closed()
        If moWindow Is Nothing Then Return
        If moWindow.WindowState = FormWindowState.Normal Then Bounds = moWindow.Bounds
        moWindow = Nothing
        VTProcess100.modMain.goDPMgr.UnNotify(Symbol, Country, Exchange, SymbolType, Me)
        Dim oCoreLib As CCoreLib = TryCast(modUtilityMain.goOTUtility, CCoreLib)
        If oCoreLib IsNot Nothing Then oCoreLib.RemoveChart(Me)
        If modUtilityMain.goBrokerManager IsNot Nothing Then modUtilityMain.goBrokerManager.DestroyPlot(ChartID)
    End Sub

    ''' <summary>The user closed the chart's window.</summary>
    Public Event ClosedByUser(ByVal oChart As CChart)

    Friend Sub OnClosedByUser()
        RaiseEvent ClosedByUser(Me)
    End Sub

    ''' <summary>Where the open window stands now, else where it stood last.</summary>
    Public ReadOnly Property CurrentBounds() As Rectangle
        Get
            If moWindow IsNot Nothing AndAlso moWindow.WindowState = FormWindowState.Normal Then Return moWindow.Bounds
            Return Bounds
        End Get
    End Property

    ''' <summary>The chart's own drawing objects, in the order they were added.</summary>
    Public ReadOnly Property Graphs() As List(Of IOTGraph)
        Get
            Return New List(Of IOTGraph)(mcolGraphs)
        End Get
    End Property

    ''' <summary>The graphs drawn on the chart: its own, then those the utility object keeps for its symbol and period.</summary>
    Private Function AllGraphs() As List(Of IOTGraph)
        Dim colGraphs As New List(Of IOTGraph)(mcolGraphs)
        Dim oCoreLib As CCoreLib = TryCast(modUtilityMain.goOTUtility, CCoreLib)
        If oCoreLib Is Nothing Then Return colGraphs
        For Each oGraph As IOTGraph In oCoreLib.Graphs(Symbol, Country, Exchange, SymbolType, Periodicity, Compression)
            If Not mcolJoined.Contains(oGraph) Then
                oGraph.Initialize(Me, Me, TryCast(moDP, COTDPBase))
                mcolJoined.Add(oGraph)
            End If
            colGraphs.Add(oGraph)
        Next
        Return colGraphs
    End Function

    ''' <summary>
    ''' Draws the chart into g at the size oSize: the bars with their scales, each graph on the
    ''' price zone, then the broker manager's trade-plan plots for the chart.
    ''' </summary>
    Public Sub Paint(ByVal g As Graphics, ByVal oSize As Size)
        Dim oBroker As IBrokerManager = modUtilityMain.goBrokerManager
        mnChevronAreaWidth = 0
        If oBroker IsNot Nothing AndAlso moDP IsNot Nothing Then
            ' The broker manager measures its markers on the chart's scales at this size.
            Layout(oSize)
            mnChevronAreaWidth = oBroker.ChevronAreaWidth(ChartID, Me, moDP)
        End If
        Layout(oSize)
        BeginDraw(g)
        Try
            DrawChart()
            If moDP Is Nothing Then Return
            Dim tZone As tScale = mtScale.tDevScale
            For Each oGraph As IOTGraph In AllGraphs()
                oGraph.Draw(tZone.fOriginX, tZone.fOriginY, tZone.fWidth, tZone.fHeight, mnStartRec, mnEndRec)
            Next
            If oBroker IsNot Nothing Then
                oBroker.DrawIntoBuffers(moDP, TradePlansPlot(), ChartID)
                oBroker.DrawBuffers(ChartID)
            End If
        Finally
            EndDraw()
        End Try
    End Sub

    ''' <summary>The chart drawn at the size oSize (for printing); a shown chart keeps its window's layout.</summary>
    Public Function Render(ByVal oSize As Size) As Bitmap
        Render = New Bitmap(Math.Max(1, oSize.Width), Math.Max(1, oSize.Height))
        Using g As Graphics = Graphics.FromImage(Render)
            Paint(g, oSize)
        End Using
        If moWindow IsNot Nothing Then Layout(moWindow.ClientSize)
    End Function

    ''' <summary>The plot that the broker manager draws the chart's trade plans for: the chart's own system plot.</summary>
    Private Function TradePlansPlot() As CSystemPlotExBase
        If moTradePlansPlot Is Nothing Then
            moTradePlansPlot = New CChartPlot
            moTradePlansPlot.Initialize(Me, moDP, Periodicity, Compression, Symbol, enuPlotType.enuPlotTypeTradePlans, enuPCDChartZone.enuChartZonePricePlot)
        End If
        Return moTradePlansPlot
    End Function

    ' ---- the mouse: each event goes to the graphs in turn until one takes it, else to the broker manager ----

    Private Shared Function Buttons(ByVal nButtons As MouseButtons) As enuMouseButtons
        If (nButtons And MouseButtons.Left) <> 0 Then Buttons = Buttons Or enuMouseButtons.enuLeftButton
        If (nButtons And MouseButtons.Right) <> 0 Then Buttons = Buttons Or enuMouseButtons.enuRightButton
        If (nButtons And MouseButtons.Middle) <> 0 Then Buttons = Buttons Or enuMouseButtons.enuMiddleButton
    End Function

    Private Shared Function KeyMasks(ByVal nKeys As Keys) As enuKeyMasks
        If (nKeys And Keys.Shift) <> 0 Then KeyMasks = KeyMasks Or enuKeyMasks.enuShiftMask
        If (nKeys And Keys.Control) <> 0 Then KeyMasks = KeyMasks Or enuKeyMasks.enuCtrlMask
        If (nKeys And Keys.Alt) <> 0 Then KeyMasks = KeyMasks Or enuKeyMasks.enuAltMask
    End Function

    Private Enum enuMouseEvent
        Down
        Move
        Up
    End Enum

    ''' <summary>A mouse event at the device point (fX, fY); True when a graph or plot took it (the chart is then redrawn).</summary>
    Private Function MouseEvent(ByVal nEvent As enuMouseEvent, ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
        If moDP Is Nothing Then Return False
        Dim tZone As tScale = mtScale.tDevScale

        For Each oGraph As IOTGraph In AllGraphs()
            Select Case nEvent
                Case enuMouseEvent.Down : MouseEvent = oGraph.MouseDown(nButton, nShift, fX, fY, tZone.fOriginX, tZone.fOriginY, tZone.fWidth, tZone.fHeight)
                Case enuMouseEvent.Move : MouseEvent = oGraph.MouseMove(nButton, nShift, fX, fY, tZone.fOriginX, tZone.fOriginY, tZone.fWidth, tZone.fHeight)
                Case Else : MouseEvent = oGraph.MouseUp(nButton, nShift, fX, fY, tZone.fOriginX, tZone.fOriginY, tZone.fWidth, tZone.fHeight)
            End Select
            If MouseEvent Then Exit For
        Next
        Dim oBroker As IBrokerManager = modUtilityMain.goBrokerManager
        If Not MouseEvent AndAlso oBroker IsNot Nothing Then
            Select Case nEvent
                Case enuMouseEvent.Down : MouseEvent = oBroker.MouseDown(nButton, nShift, fX, fY, tZone.fOriginX, tZone.fOriginY, tZone.fWidth, tZone.fHeight, ChartID)
                Case enuMouseEvent.Move : MouseEvent = oBroker.MouseMove(nButton, nShift, fX, fY, tZone.fOriginX, tZone.fOriginY, tZone.fWidth, tZone.fHeight, ChartID)
                Case Else : MouseEvent = oBroker.MouseUp(nButton, nShift, fX, fY, tZone.fOriginX, tZone.fOriginY, tZone.fWidth, tZone.fHeight, ChartID)
            End Select
        End If
        If MouseEvent Then SetDirty("Mouse")
    End Function

    ''' <summary>The mouse pressed at pixel (nX, nY) of the chart's window.</summary>
    Public Function MouseDown(ByVal nButtons As MouseButtons, ByVal nKeys As Keys, ByVal nX As Integer, ByVal nY As Integer) As Boolean
        Return MouseEvent(enuMouseEvent.Down, Buttons(nButtons), KeyMasks(nKeys), nX, nY)
    End Function

    Public Function MouseMove(ByVal nButtons As MouseButtons, ByVal nKeys As Keys, ByVal nX As Integer, ByVal nY As Integer) As Boolean
        Return MouseEvent(enuMouseEvent.Move, Buttons(nButtons), KeyMasks(nKeys), nX, nY)
    End Function

    Public Function MouseUp(ByVal nButtons As MouseButtons, ByVal nKeys As Keys, ByVal nX As Integer, ByVal nY As Integer) As Boolean
        Return MouseEvent(enuMouseEvent.Up, Buttons(nButtons), KeyMasks(nKeys), nX, nY)
    End Function

    ' ---- IOTGraphManager: the chart's own drawing objects ----

    ''' <summary>Puts the graph on the chart in the zone: it draws from the next paint on.</summary>
    Public Sub AddGraph(ByVal oGraph As IOTGraph, ByVal nChartZone As enuPCDChartZone) Implements IOTGraphManager.AddGraph
        mcolGraphs.Add(oGraph)
        oGraph.GraphScale = nChartZone
        oGraph.Initialize(Me, Me, TryCast(moDP, COTDPBase))
        SetDirty("AddGraph")
    End Sub

    ''' <summary>Takes the graph off the chart; Nothing takes every graph off.</summary>
    Public Sub DeleteGraph(ByRef oGraph As Object) Implements IOTGraphManager.DeleteGraph
        For Each oOne As IOTGraph In mcolGraphs.ToList()
            If oGraph Is Nothing OrElse oOne Is oGraph Then
                oOne.Terminate()
                mcolGraphs.Remove(oOne)
            End If
        Next
        SetDirty("DeleteGraph")
    End Sub

    Public ReadOnly Property OTPicture() As IOTPicture Implements IOTGraphManager.OTPicture
        Get
            Return Me
        End Get
    End Property

    ''' <summary>A plug-in's plot on the chart, created by its ProgID ("Assembly.Class").</summary>
    Public Function CreateSystemPlot(ByVal oDP As IOTDP, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sCaption As String, ByVal sName As String, ByVal nPlotType As enuPlotType, ByVal sProgId As String, ByVal oChild As Object) As IOTSystemPlotEx Implements IOTGraphManager.CreateSystemPlot
        Dim oPlot As CSystemPlotExBase
        If sProgId.IndexOf("."c) < 0 Then
            ' A ProgID without its library names no plug-in: the child (oChild) draws on a plot of the chart's own.
            oPlot = New CChartPlot
        Else
            oPlot = CType(Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf("."c)), sProgId).Unwrap(), CSystemPlotExBase)
        End If
        oPlot.Name = sName
        oPlot.ProgID = sProgId
        oPlot.Initialize(Me, oDP, nPeriodicity, nCompression, sCaption, nPlotType, enuPCDChartZone.enuChartZoneSystemPlot)
        mcolSystemPlots.Add(oPlot)
        Return oPlot
    End Function

    Public Sub DeleteSystemPlot(ByVal oSystemPlot As IOTSystemPlotEx) Implements IOTGraphManager.DeleteSystemPlot
        Dim oPlot As CSystemPlotExBase = TryCast(oSystemPlot, CSystemPlotExBase)
        If oPlot Is Nothing OrElse Not mcolSystemPlots.Remove(oPlot) Then Return
        oPlot.Terminate(True)
    End Sub

    Public Property GraphMode() As enuPCDGraphMode Implements IOTGraphManager.GraphMode
        Get
            Return mnGraphMode
        End Get
        Set(ByVal value As enuPCDGraphMode)
            mnGraphMode = value
        End Set
    End Property

    Public ReadOnly Property SelectedGraph() As IOTGraph Implements IOTGraphManager.SelectedGraph
        Get
            Return AllGraphs().FirstOrDefault(Function(oGraph) oGraph.Selected)
        End Get
    End Property

    ''' <summary>The graphs take no double click.</summary>
    Public Function DoubleClick(ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.DoubleClick
        Return False
    End Function

    ''' <summary>Delete takes the selected drawing object off the chart.</summary>
    Public Function KeyDown(ByVal nKeyCode As Short, ByVal nShift As enuKeyMasks) As Boolean Implements IOTGraphManager.KeyDown
        Dim oSelected As Object = mcolGraphs.FirstOrDefault(Function(oGraph) oGraph.Selected)
        If nKeyCode <> Keys.Delete OrElse oSelected Is Nothing Then Return False
        DeleteGraph(oSelected)
        Return True
    End Function

    ''' <summary>The mouse at the device point (fX, fY).</summary>
    Private Function IOTGraphManager_MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseDown
        Return MouseEvent(enuMouseEvent.Down, nButton, nShift, fX, fY)
    End Function

    Private Function IOTGraphManager_MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseMove
        Return MouseEvent(enuMouseEvent.Move, nButton, nShift, fX, fY)
    End Function

    Private Function IOTGraphManager_MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseUp
        Return MouseEvent(enuMouseEvent.Up, nButton, nShift, fX, fY)
    End Function

    ' ---- INSChart: the chart as the utility object and the plots see it ----

    Public Property NumRec() As Integer Implements INSChart.NumRec
        Get
            Return mnEndRec - mnStartRec + 1
        End Get
        Set(ByVal value As Integer)
            mnBarSpacing = If(value > 0, Math.Max(1, CInt(mtScale.tDevScale.fWidth) \ value), BAR_SPACING)
            SetDirty("NumRec")
        End Set
    End Property

    Public Property BTStartDate() As Date Implements INSChart.BTStartDate
    Public Property BTEndDate() As Date Implements INSChart.BTEndDate
    Public Property AutoScale() As Boolean = True Implements INSChart.AutoScale
    Public Property AutoScaleLockVisible() As Boolean Implements INSChart.AutoScaleLockVisible
    Public Property ExpandedTop() As Boolean Implements INSChart.ExpandedTop
    Public Property ExpandedSide() As Boolean Implements INSChart.ExpandedSide
    Public Property SelectedTab() As Integer Implements INSChart.SelectedTab
    ''' <summary>The chart's colours and fonts (CChartTemplate).</summary>
    Public Property Template() As Object = New CChartTemplate Implements INSChart.Template

    Public ReadOnly Property DP() As IOTDP Implements INSChart.DP
        Get
            Return moDP
        End Get
    End Property

    ''' <summary>The chart's symbol in another periodicity and compression.</summary>
    Public ReadOnly Property DPEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements INSChart.DPEx
        Get
            Return VTProcess100.modMain.goDPMgr.GetDP(Symbol, Country, Exchange, SymbolType, nPeriodicity, nCompression)
        End Get
    End Property

    ''' <summary>The chart is drawn again.</summary>
    Public Sub SetDirty(ByVal sReason As String) Implements INSChart.SetDirty
        If moWindow Is Nothing OrElse moWindow.IsDisposed Then Return
        If moWindow.InvokeRequired Then
            moWindow.BeginInvoke(New Action(Of String)(AddressOf SetDirty), sReason)
        Else
            moWindow.Invalidate()
        End If
    End Sub

    ''' <summary>The chart shows its symbol in another periodicity and compression.</summary>
    Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements INSChart.PeriodicityCompression
        Periodicity = nPeriodicity
        Compression = nCompression
        If modUtilityMain.goBrokerManager IsNot Nothing Then modUtilityMain.goBrokerManager.DestroyPlot(ChartID)
        moTradePlansPlot = Nothing
        LoadData()
        If moWindow IsNot Nothing Then moWindow.Text = Caption()
    End Sub

    Public Sub SetMenuEvent(ByVal oEvent As INSChartMenuEvents) Implements INSChart.SetMenuEvent
        moMenuEvents = oEvent
    End Sub

    Public ReadOnly Property ChartHandle() As Integer Implements INSChart.ChartHandle
        Get
            If moWindow Is Nothing Then Return 0
            Return moWindow.Handle.ToInt32()
        End Get
    End Property

    ''' <summary>The window's caption: the symbol and its period.</summary>
    Public Function Caption() As String
        Dim sPeriod As String
        Select Case Periodicity
            Case enuPeriodicity.enuPeriodTicks : sPeriod = "Ticks"
            Case enuPeriodicity.enuPeriodMinutes : sPeriod = "Minutes"
            Case enuPeriodicity.enuPeriodWeekly : sPeriod = "Weekly"
            Case enuPeriodicity.enuPeriodMonthly : sPeriod = "Monthly"
            Case enuPeriodicity.enuPeriodQuarterly : sPeriod = "Quarterly"
            Case enuPeriodicity.enuPeriodYearly : sPeriod = "Yearly"
            Case Else : sPeriod = "Daily"
        End Select
        sPeriod = modLocalize.TL(sPeriod)
        If Compression > 1 OrElse Periodicity = enuPeriodicity.enuPeriodMinutes Then sPeriod = Compression & " " & sPeriod
        Return Symbol & " (" & sPeriod & ")"
    End Function

    ' ---- IOTDataNotify: the chart redraws when its symbol's bars change ----

    Public ReadOnly Property Name() As String Implements IOTDataNotify.Name
        Get
            Return "Chart " & ChartID
        End Get
    End Property

    Public ReadOnly Property IsChart() As Boolean Implements IOTDataNotify.IsChart
        Get
            Return True
        End Get
    End Property

    Public Sub NotifyBars(ByVal oRTData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars
        SetDirty("NotifyBars")
    End Sub

    Public Sub NotifyChange(ByVal oRTData As IOTRTData, ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTDataNotify.NotifyChange
        SetDirty("NotifyChange")
    End Sub

    Public Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotify.NotifyTick
        If bTrade Then SetDirty("NotifyTick")
    End Sub

    ' ---- the chart as the book keeps it ----

    ''' <summary>The chart's settings as one line: ID, symbol, period, place.</summary>
    Public Function ToSettings() As String
        Return String.Join("|", ChartID, Symbol, Country, Exchange, CInt(SymbolType), CInt(Periodicity), Compression, CurrentBounds.X, CurrentBounds.Y, CurrentBounds.Width, CurrentBounds.Height)
    End Function

    ''' <summary>A chart from the line ToSettings gave.</summary>
    Public Shared Function FromSettings(ByVal sSettings As String) As CChart
        Dim asParts() As String = sSettings.Split("|"c)
        Dim oChart As New CChart(asParts(1), asParts(2), asParts(3), CType(CInt(asParts(4)), enuSymbolType), CType(CInt(asParts(5)), enuPeriodicity), CShort(asParts(6)))
        oChart.ChartID = asParts(0)
        oChart.Bounds = New Rectangle(CInt(asParts(7)), CInt(asParts(8)), CInt(asParts(9)), CInt(asParts(10)))
        Return oChart
    End Function

    ''' <summary>A drawing object as the book keeps it: its class and its settings.</summary>
    Public Shared Function GraphToSettings(ByVal oGraph As IOTGraph) As String
        Return oGraph.GetType().FullName & ", " & oGraph.GetType().Assembly.GetName().Name & "|" & Convert.ToBase64String(oGraph.GetSettings())
    End Function

    ''' <summary>Puts back on the chart the drawing object that GraphToSettings gave.</summary>
    Public Sub AddGraphFromSettings(ByVal sSettings As String)
        Dim nBar As Integer = sSettings.LastIndexOf("|"c)
        Dim oGraph As IOTGraph = CType(Activator.CreateInstance(Type.GetType(sSettings.Substring(0, nBar), True)), IOTGraph)
        oGraph.SetSettings(Convert.FromBase64String(sSettings.Substring(nBar + 1)))
        AddGraph(oGraph, enuPCDChartZone.enuChartZonePricePlot)
    End Sub

    ''' <summary>A chart of the same symbol, period and place, without the drawing objects (the page's layout).</summary>
    Public Function CopyLayout() As CChart
        Dim oChart As New CChart(Symbol, Country, Exchange, SymbolType, Periodicity, Compression)
        oChart.Bounds = CurrentBounds
        Return oChart
    End Function

    ''' <summary>
    ''' A system plot of the chart's own (the one it hands the broker manager with its bars, and those
    ''' its graphs create for themselves): what is plotted over the price bars is also drawn on the
    ''' picture of its graph manager, into whatever buffer is enabled there.
    ''' </summary>
    Private Class CChartPlot
        Inherits CSystemPlotExBase

        ''' <summary>The device point of a record's bar at the value fValue; False when there is no picture or bar.</summary>
        Private Function DevicePoint(ByVal nRec As Integer, ByVal fValue As Single, ByRef fX As Single, ByRef fY As Single) As Boolean
            Dim oDP As CNSDPBase = TryCast(moDP, CNSDPBase)
            If moGraphManager Is Nothing OrElse moGraphManager.OTPicture Is Nothing OrElse oDP Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec Then Return False
            CScaling.ConvertCoordinates(moGraphManager.OTPicture.UserScales(enuScaleTypes.enuScaleDevice), True, oDP.TBO(nRec), fValue, fX, fY)
            Return True
        End Function

        Private Sub DrawLine(ByVal nRec1 As Integer, ByVal fValue1 As Single, ByVal nRec2 As Integer, ByVal fValue2 As Single, ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Integer)
            Dim fX1, fY1, fX2, fY2 As Single
            If Not DevicePoint(nRec1, fValue1, fX1, fY1) OrElse Not DevicePoint(nRec2, fValue2, fX2, fY2) Then Return
            Dim oPicture As IOTPicture = moGraphManager.OTPicture
            oPicture.LineStyle = nStyle
            oPicture.LineWidth = nWidth
            oPicture.Line(0, fX1, fY1, fX2, fY2, nColor)
            oPicture.LineStyle = enuLineStyle.enuLineStyleSolid
            oPicture.LineWidth = 1
        End Sub

        ''' <summary>The line through the values from bar to bar; a single bar's value is drawn a bar wide.</summary>
        Public Overrides Sub PlotPriceIndicator(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal afValues() As Single, ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Integer)
            MyBase.PlotPriceIndicator(nStartRec, nEndRec, afValues, nColor, nStyle, nWidth)
            If afValues Is Nothing OrElse afValues.Length = 0 Then Return
            If nEndRec <= nStartRec Then DrawLine(nStartRec, afValues(0), nStartRec + 1, afValues(0), nColor, nStyle, nWidth)
            For nRec As Integer = nStartRec To Math.Min(nEndRec, nStartRec + afValues.Length - 1) - 1
                DrawLine(nRec, afValues(nRec - nStartRec), nRec + 1, afValues(nRec - nStartRec + 1), nColor, nStyle, nWidth)
            Next
        End Sub

        Public Overrides Sub PlotPriceVerticalMarker(ByVal nRec As Integer, ByVal fHigh As Single, ByVal fLow As Single, ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Integer)
            MyBase.PlotPriceVerticalMarker(nRec, fHigh, fLow, nColor, nStyle, nWidth)
            DrawLine(nRec, fHigh, nRec, fLow, nColor, nStyle, nWidth)
        End Sub
    End Class

End Class
