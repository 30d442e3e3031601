Imports DravoNo
Imports VTUtility100

''' <summary>
''' The utility object (DravoNo.IOTUtility) that the program hands to its plug-ins, the trade-plan
''' engine, the charts and the option tools (VTUtility100.modUtilityMain.goOTUtility): the program's
''' mode and profile, its windows, its indicator library, the symbols and periods of its data
''' (VTProcess100's data and analysis managers), and the graphs that plug-ins put on the charts of a symbol
''' and period, kept here for the charts registered with AddChart, which are told to redraw when
''' their symbol's graphs, orders or positions change.
''' </summary>
<ComClass(CCoreLibClassID, CCoreLibInterfaceID)> _
Public Class CCoreLib
    Implements IOTUtility, IFulcrumNotify

    Private ReadOnly msProfileName As String
    Private moIndicatorLib As CIndicatorLibBase
    Private ReadOnly mcolCharts As New List(Of INSChart)
    ''' <summary>The graphs of each symbol and period, under GraphKey.</summary>
    Private ReadOnly mcolGraphs As New Dictionary(Of String, List(Of IOTGraph))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolSDKCollections As New Dictionary(Of IOTUtility.enuSDKCollectionType, SortedList)
    Private mbEliteTraderConnected As Boolean

    Public Sub New(ByVal sProfileName As String)
        msProfileName = sProfileName
        mcolSDKCollections.Add(IOTUtility.enuSDKCollectionType.enuTypeStops, New SortedList)
        mcolSDKCollections.Add(IOTUtility.enuSDKCollectionType.enuTypeVirtual, New SortedList)
    End Sub

    Public ReadOnly Property ProfileName() As String Implements IOTUtility.ProfileName
        Get
            Return msProfileName
        End Get
    End Property

    Public ReadOnly Property Mode() As enuMode Implements IOTUtility.Mode
        Get
            Return modUtilityMain.goGlobals.Mode
        End Get
    End Property

    ''' <summary>True when the program trades on simulated data.</summary>
    Public Function SimMode() As Boolean Implements IOTUtility.SimMode
        Return modUtilityMain.goGlobals.Mode = enuMode.SimData
    End Function

    ''' <summary>The program's indicator library (VTIndi100), made on first use.</summary>
    Public ReadOnly Property IndicatorLib() As CIndicatorLibBase Implements IOTUtility.IndicatorLib
        Get
            If moIndicatorLib Is Nothing Then moIndicatorLib = New VTIndi100.CIndicatorLib
            Return moIndicatorLib
        End Get
    End Property

    ' ---- windows ----

    Private Shared Function MainForm() As Form
        Dim oMain As CWindowInfo = TryCast(modUtilityMain.goMainWindow, CWindowInfo)
        If oMain Is Nothing Then Return Nothing
        Return oMain.Form
    End Function

    Public Function MainHandle() As Integer Implements IOTUtility.MainHandle
        If modUtilityMain.goMainWindow Is Nothing Then Return 0
        Return modUtilityMain.goMainWindow.Handle
    End Function

    ''' <summary>The handle of the main window's active child window (the active chart); 0 when none.</summary>
    Public Function ActiveChartHandle() As Integer Implements IOTUtility.ActiveChartHandle
        Dim oMain As Form = MainForm()
        If oMain Is Nothing OrElse oMain.ActiveMdiChild Is Nothing Then Return 0
        Return oMain.ActiveMdiChild.Handle.ToInt32()
    End Function

    Public Sub MainWindowDetails(ByRef oWindowInfo As IWindowInfo) Implements IOTUtility.MainWindowDetails
        oWindowInfo = modUtilityMain.goMainWindow
    End Sub

    ''' <summary>The active chart's window; Nothing when no chart is open.</summary>
    Public Sub MainChartDetails(ByRef oWindowInfo As IWindowInfo) Implements IOTUtility.MainChartDetails
        Dim oMain As Form = MainForm()
        oWindowInfo = Nothing
        If oMain IsNot Nothing AndAlso oMain.ActiveMdiChild IsNot Nothing Then oWindowInfo = New CWindowInfo(oMain.ActiveMdiChild)
    End Sub

    ' ---- charts ----

    ''' <summary>Registers an open chart: it is told to redraw when its symbol's graphs, orders or positions change.</summary>
    Public Sub AddChart(ByVal oChart As INSChart)
        SyncLock mcolCharts
            If Not mcolCharts.Contains(oChart) Then mcolCharts.Add(oChart)
        End SyncLock
    End Sub

    Public Sub RemoveChart(ByVal oChart As INSChart)
        SyncLock mcolCharts
            mcolCharts.Remove(oChart)
        End SyncLock
    End Sub

    ''' <summary>The registered charts of the symbol (every period).</summary>
    Private Function ChartsOf(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As List(Of INSChart)
        SyncLock mcolCharts
            Return mcolCharts.Where(Function(oChart)
                                        Dim oDP As CNSDPBase = TryCast(oChart.DP, CNSDPBase)
                                        Return oDP IsNot Nothing AndAlso String.Equals(oDP.Symbol, sSymbol, StringComparison.OrdinalIgnoreCase) AndAlso _
                                            String.Equals(oDP.Country, sCountry, StringComparison.OrdinalIgnoreCase) AndAlso _
                                            String.Equals(oDP.Exchange, sExchange, StringComparison.OrdinalIgnoreCase) AndAlso oDP.SymbolType = nSymbolType
                                    End Function).ToList()
        End SyncLock
    End Function

    ''' <summary>The active chart among the registered ones; Nothing when none is active.</summary>
    Private Function ActiveChart() As INSChart
        Dim nHandle As Integer = ActiveChartHandle()
        If nHandle = 0 Then Return Nothing
        SyncLock mcolCharts
            Return mcolCharts.FirstOrDefault(Function(oChart) oChart.ChartHandle = nHandle)
        End SyncLock
    End Function

    Public Sub RefreshChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTUtility.RefreshChart
        For Each oChart As INSChart In ChartsOf(sSymbol, sCountry, sExchange, nSymbolType)
            oChart.SetDirty("RefreshChart")
        Next
    End Sub

    Private ReadOnly Property FulcrumNotifyName() As String Implements IFulcrumNotify.Name
        Get
            Return "Utility"
        End Get
    End Property

    ''' <summary>A fulcrum fired (the trade-plan engine tells the utility object): its symbol's charts show it fired.</summary>
    Public Sub FulcrumFired(ByVal oFulcrum As IFulcrum) Implements IFulcrumNotify.FulcrumFired
        RefreshChart(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)
    End Sub

    ''' <summary>Switches the charts between all sessions and the regular session (goGlobals.AllSessions) and redraws the symbol's.</summary>
    Public Sub SwitchSessionsView(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTUtility.SwitchSessionsView
        modUtilityMain.goGlobals.AllSessions = Not modUtilityMain.goGlobals.AllSessions
        RefreshChart(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    ''' <summary>The symbol's chart shows the periodicity and compression.</summary>
    Public Sub ReplaceChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTUtility.ReplaceChart
        For Each oChart As INSChart In ChartsOf(sSymbol, sCountry, sExchange, nSymbolType)
            oChart.PeriodicityCompression(nPeriodicity, nCompression)
        Next
    End Sub

    ''' <summary>The program's current periodicity and compression (daily, as the charts take, where none is set).</summary>
    Public Sub GetCurrentPC(ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short) Implements IOTUtility.GetCurrentPC
        nPeriodicity = modUtilityMain.goGlobals.MainPeriodicity
        nCompression = modUtilityMain.goGlobals.MainCompression
        If nCompression <= 0 Then
            nPeriodicity = enuPeriodicity.enuPeriodDaily
            nCompression = 1
        End If
    End Sub

    ''' <summary>Makes the periodicity and compression the program's current ones, and the active chart's.</summary>
    Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTUtility.PeriodicityCompression
        Dim oChart As INSChart = ActiveChart()
        modUtilityMain.goGlobals.MainPeriodicity = nPeriodicity
        modUtilityMain.goGlobals.MainCompression = nCompression
        If oChart IsNot Nothing Then oChart.PeriodicityCompression(nPeriodicity, nCompression)
    End Sub

    ''' <summary>The periods whose bars the data server has loaded.</summary>
    Public Function LoadedPCs(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short) As Integer Implements IOTUtility.LoadedPCs
        Return VTProcess100.modMain.goDataServer.LoadedPCs(anPeriodicities, anCompressions)
    End Function

    ' ---- graphs ----

    Private Shared Function SymbolKey(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return sSymbol & "|" & sCountry & "|" & sExchange & "|" & CInt(nSymbolType) & "|"
    End Function

    Private Shared Function GraphKey(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
        Return SymbolKey(sSymbol, sCountry, sExchange, nSymbolType) & CInt(nPeriodicity) & "|" & nCompression
    End Function

    ''' <summary>The graphs on the charts of the symbol in the period, in the order they were added.</summary>
    Public Function Graphs(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As List(Of IOTGraph)
        Dim colGraphs As List(Of IOTGraph) = Nothing
        SyncLock mcolGraphs
            If mcolGraphs.TryGetValue(GraphKey(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression), colGraphs) Then Return New List(Of IOTGraph)(colGraphs)
        End SyncLock
        Return New List(Of IOTGraph)
    End Function

    Public Sub AddGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) Implements IOTUtility.AddGraph
        Dim sKey As String = GraphKey(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
        SyncLock mcolGraphs
            If Not mcolGraphs.ContainsKey(sKey) Then mcolGraphs.Add(sKey, New List(Of IOTGraph))
            If Not mcolGraphs(sKey).Contains(oGraph) Then mcolGraphs(sKey).Add(oGraph)
        End SyncLock
        RefreshChart(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    Public Sub ChangeGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) Implements IOTUtility.ChangeGraph
        RefreshChart(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    Public Sub DeleteGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) Implements IOTUtility.DeleteGraph
        Dim colGraphs As List(Of IOTGraph) = Nothing
        SyncLock mcolGraphs
            If mcolGraphs.TryGetValue(GraphKey(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression), colGraphs) Then colGraphs.Remove(oGraph)
        End SyncLock
        RefreshChart(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    ''' <summary>The graph of the type whose tag is nID (a fulcrum's ID) on the symbol's charts in the period; Nothing when none.</summary>
    Public Function GetGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nGraphType As enuGraphType, ByVal nID As Integer) As IOTGraph Implements IOTUtility.GetGraph
        Return Graphs(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression).FirstOrDefault(Function(oGraph) oGraph.Type = nGraphType AndAlso IsTag(oGraph, nID))
    End Function

    Private Shared Function IsTag(ByVal oGraph As IOTGraph, ByVal nID As Integer) As Boolean
        Dim oTag As Object = oGraph.GetTag()
        Return oTag IsNot Nothing AndAlso IsNumeric(oTag) AndAlso CInt(oTag) = nID
    End Function

    ''' <summary>Selects the graph on the symbol's charts in the period; the others there are unselected.</summary>
    Public Sub SelectGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) Implements IOTUtility.SelectGraph
        For Each oOther As IOTGraph In Graphs(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
            oOther.Selected = oOther Is oGraph
        Next
        RefreshChart(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    ''' <summary>Takes the fulcrum's graphs off the symbol's charts in every period.</summary>
    Public Sub RemoveFulcrum(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFulcrumID As Integer) Implements IOTUtility.RemoveFulcrum
        Dim sPrefix As String = SymbolKey(sSymbol, sCountry, sExchange, nSymbolType)
        SyncLock mcolGraphs
            For Each oEntry As KeyValuePair(Of String, List(Of IOTGraph)) In mcolGraphs
                If oEntry.Key.StartsWith(sPrefix, StringComparison.OrdinalIgnoreCase) Then oEntry.Value.RemoveAll(Function(oGraph) oGraph.Type = enuGraphType.enuFulcrum AndAlso IsTag(oGraph, nFulcrumID))
            Next
        End SyncLock
        RefreshChart(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    ''' <summary>The order ticket is the chart's: nValue stays as the caller gave it until the charts hold one.</summary>
    Public Sub CurrentOrderDetails(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nValue As Integer, ByVal oOrder As Object, ByVal fPrice As Double, ByVal oTag As Object) Implements IOTUtility.CurrentOrderDetails
    End Sub

    ' ---- symbols, stops and signals ----

    ''' <summary>The symbol as the program's data holds it; False when the data feed has no bars for it.</summary>
    Public Function GetSymbolInfo(ByVal sSymbol As String, ByVal sCountry As String, ByRef oSymbol As INSSymbol) As Boolean Implements IOTUtility.GetSymbolInfo
        Dim tSymbol As tSymbol, tResolved As tSymbol
        tSymbol.sSymbol = sSymbol
        tSymbol.sCountry = sCountry
        tSymbol.nSymbolType = enuSymbolType.enuSymbolTypeStock
        If Not VTProcess100.modMain.goDPMgr.ResolveSymbol(tSymbol, tSymbol, tResolved) Then Return False
        oSymbol = New VTProcess100.CSymbol(tResolved.sSymbol, tResolved.sCountry, tResolved.sExchange, tResolved.nSymbolType, "Utility")
        Return True
    End Function

    ''' <summary>A new stop plug-in by its ProgID.</summary>
    Public Function CreateStop(ByVal sProgID As String) As CStopBase Implements IOTUtility.CreateStop
        Return CType(DravoNo.modMain.gdelCreatePlottable(sProgID), CStopBase)
    End Function

    ''' <summary>The SDK plug-ins of the kind installed in the program, each name with its ProgID.</summary>
    Public Function GetSDKCollection(ByVal nType As IOTUtility.enuSDKCollectionType) As SortedList Implements IOTUtility.GetSDKCollection
        Return mcolSDKCollections(nType)
    End Function

    ''' <summary>
    ''' The analysed symbols with a long and with a short signal or pattern in the program's current
    ''' period, with each one's signal and pattern direction (Up for a long pattern, Down for a short one);
    ''' bOnlyPattern when no vote gave a signal.
    ''' </summary>
    Public Sub GetCurrentSignalsAndPatterns(ByRef atLongSymbols() As tSymbol, ByRef anLongSignals() As enuSignals, ByRef anLongPatterns() As enuPatternDirection, ByRef atShortSymbols() As tSymbol, ByRef anShortSignals() As enuSignals, ByRef anShortPatterns() As enuPatternDirection, ByRef bOnlyPattern As Boolean) Implements IOTUtility.GetCurrentSignalsAndPatterns
        Dim nPeriodicity As enuPeriodicity, nCompression As Short
        Dim colLong As New List(Of Tuple(Of tSymbol, enuSignals, enuPatternDirection))
        Dim colShort As New List(Of Tuple(Of tSymbol, enuSignals, enuPatternDirection))
        Dim atPatterns() As TypePatternInfo = Nothing
        Dim nSignal As enuSignals, nLongPattern As enuPatternDirection, nShortPattern As enuPatternDirection
        Dim tSymbol As tSymbol

        GetCurrentPC(nPeriodicity, nCompression)
        bOnlyPattern = True
        For Each oAnalyze As VTProcess100.CAnalyze In VTProcess100.modMain.goAnalyzeServer.Analyses()
            nSignal = CType(oAnalyze.CurrentSignal(nPeriodicity, nCompression), enuSignals)
            oAnalyze.GetPatternInfo(nPeriodicity, nCompression, atPatterns)
            nLongPattern = atPatterns.Select(Function(t) t.nDirection).FirstOrDefault(Function(n) n = enuPatternDirection.enuLongCurrent OrElse n = enuPatternDirection.enuLongRecent OrElse n = enuPatternDirection.enuLongDistant)
            nShortPattern = atPatterns.Select(Function(t) t.nDirection).FirstOrDefault(Function(n) n = enuPatternDirection.enuShortCurrent OrElse n = enuPatternDirection.enuShortRecent OrElse n = enuPatternDirection.enuShortDistant)
            If nSignal <> enuSignals.enuSignalsNone AndAlso nSignal <> enuSignals.enuSignalsExit Then bOnlyPattern = False
            tSymbol.sSymbol = oAnalyze.Symbol
            tSymbol.sDisplaySymbol = oAnalyze.Symbol
            tSymbol.sCountry = oAnalyze.Country
            tSymbol.sExchange = oAnalyze.Exchange
            tSymbol.nSymbolType = oAnalyze.SymbolType
            If IsLong(nSignal) OrElse nLongPattern <> 0 Then colLong.Add(Tuple.Create(tSymbol, nSignal, If(nLongPattern = 0, enuPatternDirection.enuNone, enuPatternDirection.Up)))
            If IsShort(nSignal) OrElse nShortPattern <> 0 Then colShort.Add(Tuple.Create(tSymbol, nSignal, If(nShortPattern = 0, enuPatternDirection.enuNone, enuPatternDirection.Down)))
        Next
        atLongSymbols = colLong.Select(Function(o) o.Item1).ToArray()
        anLongSignals = colLong.Select(Function(o) o.Item2).ToArray()
        anLongPatterns = colLong.Select(Function(o) o.Item3).ToArray()
        atShortSymbols = colShort.Select(Function(o) o.Item1).ToArray()
        anShortSignals = colShort.Select(Function(o) o.Item2).ToArray()
        anShortPatterns = colShort.Select(Function(o) o.Item3).ToArray()
    End Sub

    Private Shared Function IsLong(ByVal nSignal As enuSignals) As Boolean
        Return nSignal = enuSignals.enuSignalsLong OrElse nSignal = enuSignals.enuSignalsTradingLong OrElse nSignal = enuSignals.enuSignalsPendingLong OrElse nSignal = enuSignals.enuSignalsReinforcingLong
    End Function

    Private Shared Function IsShort(ByVal nSignal As enuSignals) As Boolean
        Return nSignal = enuSignals.enuSignalsShort OrElse nSignal = enuSignals.enuSignalsTradingShort OrElse nSignal = enuSignals.enuSignalsPendingShort OrElse nSignal = enuSignals.enuSignalsReinforcingShort
    End Function

    ' ---- the broker ----

    ''' <summary>The registered customer number (settings, section "Registration"); 0 when not registered.</summary>
    Public ReadOnly Property CustNum() As Integer Implements IOTUtility.CustNum
        Get
            If modUtilityMain.goGlobals.goIni Is Nothing Then Return 0
            Return modUtilityMain.goGlobals.goIni.LoadData("Registration", "CustNum", 0)
        End Get
    End Property

    ''' <summary>True while trading into Elite is connected (SetEliteTraderConnection).</summary>
    Public ReadOnly Property EliteTraderConnected() As Boolean
        Get
            Return mbEliteTraderConnected
        End Get
    End Property

    Public Sub SetEliteTraderConnection(ByVal bConnected As Boolean) Implements IOTUtility.SetEliteTraderConnection
        mbEliteTraderConnected = bConnected
    End Sub

    ''' <summary>
    ''' True when the broker's account trades into Elite (the broker manager says so) while Elite
    ''' trading is connected; the Elite account is the account itself.
    ''' </summary>
    Public Function GetSendTradesToElite(ByVal sBroker As String, ByVal sAccount As String, ByRef sEliteAccountValue As String, ByRef nEliteAccountNumber As Integer) As Boolean Implements IOTUtility.GetSendTradesToElite
        If Not mbEliteTraderConnected OrElse modUtilityMain.goBrokerManager Is Nothing Then Return False
        If Not modUtilityMain.goBrokerManager.AccountTradedIntoElite(sAccount) Then Return False
        sEliteAccountValue = sAccount
        Return True
    End Function

    ''' <summary>An order or position of a symbol changed: its charts redraw and so does the map.</summary>
    Private Sub SymbolTraded(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        RefreshChart(sSymbol, sCountry, sExchange, nSymbolType)
        If modUtilityMain.goWorld IsNot Nothing Then modUtilityMain.goWorld.UpdateWorld(True)
    End Sub

    Public Sub OrderSubmitted(ByVal oOrder As IOrder) Implements IOTUtility.OrderSubmitted
        SymbolTraded(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
    End Sub

    Public Sub OrderAcknowledged(ByVal oOrder As IOrder) Implements IOTUtility.OrderAcknowledged
        SymbolTraded(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
    End Sub

    ''' <summary>An executed order also goes to the Elite Trader server when its account trades into Elite.</summary>
    Public Sub OrderExecuted(ByVal oOrder As IOrder) Implements IOTUtility.OrderExecuted
        SymbolTraded(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
        If modUtilityMain.goBrokerManager IsNot Nothing Then modUtilityMain.goBrokerManager.SendOrderAndPositionToOmniVest(oOrder, Nothing)
    End Sub

    Public Sub OrderReplacePlaced(ByVal oOrder As IOrder) Implements IOTUtility.OrderReplacePlaced
        SymbolTraded(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
    End Sub

    Public Sub OrderReplaceRejected(ByVal oOrder As IOrder) Implements IOTUtility.OrderReplaceRejected
        SymbolTraded(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
    End Sub

    Public Sub OrderRemoved(ByVal oOrder As IOrder) Implements IOTUtility.OrderRemoved
        SymbolTraded(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
    End Sub

    Public Sub OrderHistoryAdded(ByVal oOrder As IOrder) Implements IOTUtility.OrderHistoryAdded
        SymbolTraded(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
    End Sub

    Public Sub OrderHistoryRemoved(ByVal oOrder As IOrder) Implements IOTUtility.OrderHistoryRemoved
        SymbolTraded(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
    End Sub

    Public Sub PositionAdded(ByVal oPosition As IPosition) Implements IOTUtility.PositionAdded
        SymbolTraded(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType)
    End Sub

    Public Sub PositionRemoved(ByVal oPosition As IPosition) Implements IOTUtility.PositionRemoved
        SymbolTraded(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType)
    End Sub

    Public Sub PositionUpdated(ByVal oPosition As IPosition) Implements IOTUtility.PositionUpdated
        SymbolTraded(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType)
    End Sub

    Public Sub PositionHistoryAdded(ByVal oPosition As IPosition) Implements IOTUtility.PositionHistoryAdded
        SymbolTraded(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType)
    End Sub

    Public Sub PositionHistoryRemoved(ByVal oPosition As IPosition) Implements IOTUtility.PositionHistoryRemoved
        SymbolTraded(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType)
    End Sub

    Public Sub PositionHistoryUpdated(ByVal oPosition As IPosition) Implements IOTUtility.PositionHistoryUpdated
        SymbolTraded(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType)
    End Sub

End Class
