Imports System.IO
Imports DravoNo
Imports EvveRen
Imports VTUtility100

''' <summary>
''' The program's brokerage: the broker clients it trades through (the paper broker, its default),
''' the brokerage database (the trade plans, fulcrums and brokerage settings), and the trade plan
''' manager that runs each client's plans on the program's data and analysis. The program's start
''' creates it (VTUtility100.modUtilityMain.goBrokerManager) and initializes it with the program's
''' notification sinks.
''' </summary>
Public Class CBrokerManager
    Implements IBrokerManager

    ''' <summary>The name of the paper broker that every installation trades through.</summary>
    Public Const PAPER_BROKER As String = "Paper Broker"
    Private Const PAPER_ACCOUNT As String = "Paper"
    Private Const PAPER_STARTING_CASH As Double = 100000
    Private Const INI_SECTION_BROKERAGE As String = "Brokerage Options"
    Private Const INI_ITEM_DEFAULT_BROKER As String = "Default Broker"

    Private ReadOnly moDataManager As IDataManager
    Private ReadOnly moAnalyzeManager As IAnalyzeManager
    Private ReadOnly moOTUtility As IOTUtility
    Private ReadOnly moClients As New CBrokerClientCollection
    Private ReadOnly mcolHandles As New List(Of Action)
    Private moDBEngine As dao.DBEngine
    Private moBrokerageDB As dao.Database
    Private moSignalWatch As IOTSignalWatch
    Private moAlertNotify As IAlertNotify
    Private moFulcrumNotify As IFulcrumNotify
    Private mnCustNum As Integer
    Private msDefaultBroker As String = PAPER_BROKER
    Private mdPortfolioDateUpdated As Date
    Private mbShutdown As Boolean

    ''' <summary>The brokerage of the program's data manager, analysis manager and utility object.</summary>
    Public Sub New(ByVal oDataManager As IDataManager, ByVal oAnalyzeManager As IAnalyzeManager, ByVal oOTUtility As IOTUtility)
        moDataManager = oDataManager
        moAnalyzeManager = oAnalyzeManager
        moOTUtility = oOTUtility
    End Sub

#Region "Start and end"

    ''' <summary>
    ''' Opens (or makes) the brokerage database, connects the paper broker (with its paper account on
    ''' a first start) and hands its order, position, notification and broker events to the program's
    ''' sinks, and starts the broker's trade plan manager, which restores the saved active plans.
    ''' </summary>
    Public Sub Initialize(ByVal oSignalWatch As IOTSignalWatch, ByVal oDPManager As IOTDPMgr, ByVal oOTAlertNotify As IAlertNotify, ByVal oOTFulcrumNotify As IFulcrumNotify, _
                          ByVal oOTOrderNotify As IOrderEventsNotify, ByVal oOTPositionNotify As IPositionEventsNotify, ByVal oOTOrderNotificationNotify As IOrderNotificationEventsNotify, _
                          ByVal oOTBrokerNotify As IBrokerEventsNotify, ByVal nCustNum As Integer) Implements IBrokerManager.Initialize
        Dim oClient As PaperBroker.CPaperBrokerClient
        Dim oSupport As COrderSupport
        Dim sError As String = String.Empty
        Dim bUnrecoverable As Boolean
        Dim sHandle As String = String.Empty

        moSignalWatch = oSignalWatch
        moAlertNotify = oOTAlertNotify
        moFulcrumNotify = oOTFulcrumNotify
        mnCustNum = nCustNum
        OpenBrokerageDB()

        oSupport = CType(COrderUtils.GetBaseOrderSupport(), COrderSupport)
        oSupport.Broker = PAPER_BROKER
        oSupport.PaperBased = True
        oClient = New PaperBroker.CPaperBrokerClient(PAPER_BROKER, oSupport, moDataManager, modAppUtils.AppPath & Path.DirectorySeparatorChar & "PaperBroker.dat")
        If oClient.AccountCollection.NumAccounts = 0 Then
            oClient.AddAccount(PAPER_ACCOUNT, PAPER_ACCOUNT, PAPER_STARTING_CASH, Nothing, 1, True, sError)
        End If
        If oOTBrokerNotify IsNot Nothing Then
            oClient.AdviseBrokerEvents(oOTBrokerNotify, sHandle)
            Dim sBrokerHandle As String = sHandle
            mcolHandles.Add(Sub() oClient.UnadviseBrokerEvents(sBrokerHandle))
        End If
        oClient.Connect(String.Empty, String.Empty, PAPER_BROKER, String.Empty, 0, 0, String.Empty, String.Empty, 0, 1, String.Empty, String.Empty, bUnrecoverable, sError)
        If oOTOrderNotify IsNot Nothing Then
            oClient.AdviseOrderEvents(oOTOrderNotify, sHandle)
            Dim sOrderHandle As String = sHandle
            mcolHandles.Add(Sub() oClient.UnadviseOrderEvents(sOrderHandle))
        End If
        If oOTPositionNotify IsNot Nothing Then
            oClient.AdvisePositionEvents(oOTPositionNotify, sHandle)
            Dim sPositionHandle As String = sHandle
            mcolHandles.Add(Sub() oClient.UnadvisePositionEvents(sPositionHandle))
        End If
        If oOTOrderNotificationNotify IsNot Nothing Then
            oClient.AdviseOrderNotificationEvents(oOTOrderNotificationNotify, sHandle)
            Dim sNotificationHandle As String = sHandle
            mcolHandles.Add(Sub() oClient.UnadviseOrderNotificationEvents(sNotificationHandle))
        End If
        moClients.AddClient(PAPER_BROKER, oClient)

        oClient.TradePlanManager = New VTTradePlanEngine100.CTradePlanManager(oClient, moDataManager, moAnalyzeManager, moOTUtility, moBrokerageDB, True)

        Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        msDefaultBroker = oIni.LoadData(INI_SECTION_BROKERAGE, INI_ITEM_DEFAULT_BROKER, PAPER_BROKER)
        oIni.Dispose()
        If Not moClients.ContainsClient(msDefaultBroker) Then msDefaultBroker = PAPER_BROKER
        CreateEliteTraderDeferred()
    End Sub

    ''' <summary>
    ''' The brokerage database file (Brokerage.vtd beside the program), with the table of saved
    ''' trade plans: a row for each broker, account, symbol and chart, the plan in TradePlanData.
    ''' </summary>
    Private Sub OpenBrokerageDB()
        Dim sPath As String = CDBUtils.BrokerageDBPath()
        moDBEngine = New dao.DBEngineClass
        If File.Exists(sPath.Replace("\"c, Path.DirectorySeparatorChar)) Then
            moBrokerageDB = moDBEngine.OpenDatabase(sPath)
        Else
            moBrokerageDB = moDBEngine.CreateDatabase(sPath, ";LANGID=0x0409;CP=1252;COUNTRY=0")
        End If
        moBrokerageDB.Execute("CREATE TABLE IF NOT EXISTS [TradePlans] ([Brokerage] TEXT(255), [AccountName] TEXT(255), [Symbol] TEXT(64), [Country] TEXT(16), " & _
                              "[Exchange] TEXT(64), [SymbolType] INTEGER, [Periodicity] INTEGER, [Compression] INTEGER, [TPExchange] TEXT(64), [Active] BIT, [TradePlanData] IMAGE)")
    End Sub

    ''' <summary>Stops every client's trade plan manager and client and closes the brokerage database.</summary>
    Public Sub Shutdown() Implements IBrokerManager.Shutdown
        If mbShutdown Then Exit Sub
        mbShutdown = True
        If moEliteTrader IsNot Nothing Then
            moEliteTrader.Shutdown()
            moEliteTrader = Nothing
        End If
        For Each delUnadvise As Action In mcolHandles
            delUnadvise()
        Next
        mcolHandles.Clear()
        For Each oClient As IBrokerClient In moClients.Clients
            Dim oManager As IDisposable = TryCast(oClient.TradePlanManager, IDisposable)
            If oManager IsNot Nothing Then oManager.Dispose()
            oClient.Dispose()
        Next
        moClients.ClearClients()
        If moBrokerageDB IsNot Nothing Then
            moBrokerageDB.Close()
            moBrokerageDB = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Shutdown()
    End Sub

#End Region

#Region "Brokers"

    Public ReadOnly Property BrokerClients() As IBrokerClientCollection Implements IBrokerManager.BrokerClients
        Get
            Return moClients
        End Get
    End Property

    Public ReadOnly Property DefaultBroker() As IBrokerClient Implements IBrokerManager.DefaultBroker
        Get
            If Not moClients.ContainsClient(msDefaultBroker) Then Return Nothing
            Return moClients.Client(msDefaultBroker)
        End Get
    End Property

    Public Function BrokerList(ByRef asBrokers() As String) As Integer Implements IBrokerManager.BrokerList
        asBrokers = Array.ConvertAll(moClients.Clients, Function(c) c.Name)
        Return asBrokers.Length
    End Function

    ''' <summary>Trades through the named broker from now on (and at the next start).</summary>
    Public Function SetDefaultBroker(ByVal sBroker As String, ByRef sError As String) As Boolean Implements IBrokerManager.SetDefaultBroker
        If Not moClients.ContainsClient(sBroker) Then
            sError = "There is no broker '" & sBroker & "'."
            Return False
        End If
        msDefaultBroker = sBroker
        Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        oIni.SaveData(INI_SECTION_BROKERAGE, INI_ITEM_DEFAULT_BROKER, sBroker)
        oIni.Dispose()
        Return True
    End Function

    Public Function HasAPIBroker() As Boolean Implements IBrokerManager.HasAPIBroker
        Return Array.Exists(moClients.Clients, Function(c) Not c.PaperBased)
    End Function

    Public Function HasGXTrader() As Boolean Implements IBrokerManager.HasGXTrader
        Return moClients.ContainsClient("GXTrader")
    End Function

    Public Function HasTradeKing() As Boolean Implements IBrokerManager.HasTradeKing
        Return moClients.ContainsClient("TradeKing")
    End Function

    Public Function EditSettings() As Boolean Implements IBrokerManager.EditSettings
        Return DefaultBroker IsNot Nothing AndAlso DefaultBroker.EditSettings()
    End Function

    Public Sub ShowAccountInfo() Implements IBrokerManager.ShowAccountInfo
        If DefaultBroker IsNot Nothing Then DefaultBroker.ShowAccountInfo()
    End Sub

    Public Sub ShowPositionInfo() Implements IBrokerManager.ShowPositionInfo
        If DefaultBroker IsNot Nothing Then DefaultBroker.ShowPositionInfo()
    End Sub

    Public Sub ShowOrderInfo() Implements IBrokerManager.ShowOrderInfo
        If DefaultBroker IsNot Nothing Then DefaultBroker.ShowOrderInfo()
    End Sub

    Public Sub ShowNotifications() Implements IBrokerManager.ShowNotifications
        If DefaultBroker IsNot Nothing Then DefaultBroker.ShowNotifications()
    End Sub

    ''' <summary>The paper brokers' working orders are run against their symbols' current prices.</summary>
    Public Sub SynchOpenPositions() Implements IBrokerManager.SynchOpenPositions
        UpdatePortfolio()
    End Sub

    Public Sub UpdatePortfolio() Implements IBrokerManager.UpdatePortfolio
        For Each oClient As IBrokerClient In moClients.Clients
            If oClient.PaperBased Then oClient.ProcessEntirePortfolio(enuPeriodicity.enuPeriodDaily, 1)
        Next
        mdPortfolioDateUpdated = Now
    End Sub

    Public Sub ImportPortfolio(ByVal sPortfolioDBPath As String, ByVal sOTDBPath As String) Implements IBrokerManager.ImportPortfolio
        If DefaultBroker IsNot Nothing Then DefaultBroker.ImportPortfolio(sPortfolioDBPath)
    End Sub

    ''' <summary>The accounts of the paper brokers.</summary>
    Public Function GetSimulationAccounts(ByRef asAccountNames() As String) As Integer Implements IBrokerManager.GetSimulationAccounts
        Dim colNames As New List(Of String)
        For Each oClient As IBrokerClient In moClients.Clients
            If oClient.PaperBased Then colNames.AddRange(oClient.AccountCollection.Accounts.ConvertAll(Function(a) a.AccountName))
        Next
        asAccountNames = colNames.ToArray()
        Return asAccountNames.Length
    End Function

    ''' <summary>The paper account's orders as the simulation takes them (DravoNo.CEquityOrder holds nothing to fill in).</summary>
    Public Function GetSimulationOrdersFromPortfolio(ByVal sAccountName As String, ByRef aoOrders() As CEquityOrder) As Integer Implements IBrokerManager.GetSimulationOrdersFromPortfolio
        Dim colOrders As New List(Of CEquityOrder)
        For Each oClient As IBrokerClient In moClients.Clients
            If Not oClient.PaperBased Then Continue For
            For Each oOrder As IOrder In oClient.HistOrderCollection.OrdersByAccount(sAccountName)
                colOrders.Add(New CEquityOrder)
            Next
        Next
        aoOrders = colOrders.ToArray()
        Return aoOrders.Length
    End Function

    ''' <summary>Account reports belong to the reporting engine; the broker manager makes none.</summary>
    Public Function GenerateReport(ByVal oDPMgr As IOTDPMgr, ByVal nReportType As enuReportTypes, ByVal sAccountName As String, ByVal dBeginDate As Date, ByVal dEndDate As Date, _
                                   ByVal bShortTerm As Boolean, ByVal bPrint As Boolean) As Boolean Implements IBrokerManager.GenerateReport
        Return False
    End Function

    ''' <summary>The broker manager keeps nothing that a licence decides.</summary>
    Public Sub ReInitSecurity() Implements IBrokerManager.ReInitSecurity
    End Sub

#End Region

#Region "Managers"

    ''' <summary>The default broker's trade plan manager.</summary>
    Public ReadOnly Property TradePlanManager() As ITradePlanManager Implements IBrokerManager.TradePlanManager
        Get
            If DefaultBroker Is Nothing Then Return Nothing
            Return DefaultBroker.TradePlanManager
        End Get
    End Property

    ''' <summary>The trade plan manager of the broker that runs the program's plans: the default one.</summary>
    Public ReadOnly Property GlobalTradePlanManager() As ITradePlanManager Implements IBrokerManager.GlobalTradePlanManager
        Get
            Return TradePlanManager
        End Get
    End Property

    Public ReadOnly Property GlobalFulcrumManager() As IFulcrumManager Implements IBrokerManager.GlobalFulcrumManager
        Get
            If TradePlanManager Is Nothing Then Return Nothing
            Return TradePlanManager.FulcrumManager
        End Get
    End Property

    Public ReadOnly Property AlertManager() As IAlertManager Implements IBrokerManager.AlertManager
        Get
            Return modUtilityMain.goAlertManager
        End Get
    End Property

    Public ReadOnly Property AnalyzeManager() As IAnalyzeManager Implements IBrokerManager.AnalyzeManager
        Get
            Return moAnalyzeManager
        End Get
    End Property

    Public ReadOnly Property DataManager() As IDataManager Implements IBrokerManager.DataManager
        Get
            Return moDataManager
        End Get
    End Property

    Public ReadOnly Property OTUtility() As IOTUtility Implements IBrokerManager.OTUtility
        Get
            Return moOTUtility
        End Get
    End Property

    ''' <summary>The game and the lab are not part of this program.</summary>
    Public ReadOnly Property GameControl() As IGameControl Implements IBrokerManager.GameControl
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property LabControl() As ILabControl Implements IBrokerManager.LabControl
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property BrokerageDB() As Object Implements IBrokerManager.BrokerageDB
        Get
            Return moBrokerageDB
        End Get
    End Property

    Public ReadOnly Property PortfolioDateUpdated() As Date Implements IBrokerManager.PortfolioDateUpdated
        Get
            Return mdPortfolioDateUpdated
        End Get
    End Property

#End Region

#Region "Charts"

    ''' <summary>The default broker's trade plan manager, which keeps a plot manager for each chart that draws.</summary>
    Private Function ChartPlans() As VTTradePlanEngine100.CTradePlanManager
        Return TryCast(TradePlanManager, VTTradePlanEngine100.CTradePlanManager)
    End Function

    ''' <summary>The chart's trade plan markers, stops and curves are drawn into its buffers.</summary>
    Public Sub DrawIntoBuffers(ByVal oDP As CNSDPBase, ByVal oPlot As CSystemPlotBase, ByVal sChartID As String) Implements IBrokerManager.DrawIntoBuffers
        If ChartPlans() IsNot Nothing Then ChartPlans().DrawIntoBuffers(oDP, oPlot, sChartID)
    End Sub

    Public Sub DrawBuffers(ByVal sChartID As String) Implements IBrokerManager.DrawBuffers
        If ChartPlans() IsNot Nothing Then ChartPlans().DrawBuffers(sChartID)
    End Sub

    Public Sub DestroyPlot(ByVal sChartID As String) Implements IBrokerManager.DestroyPlot
        If ChartPlans() IsNot Nothing Then ChartPlans().DestroyPlot(sChartID)
    End Sub

    Public Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                              ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean Implements IBrokerManager.MouseMove
        Return ChartPlans() IsNot Nothing AndAlso ChartPlans().MouseMove(nButton, Shift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight, sChartID)
    End Function

    Public Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                              ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean Implements IBrokerManager.MouseDown
        Return ChartPlans() IsNot Nothing AndAlso ChartPlans().MouseDown(nButton, Shift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight, sChartID)
    End Function

    Public Function MouseUp(ByVal Button As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                            ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean Implements IBrokerManager.MouseUp
        Return ChartPlans() IsNot Nothing AndAlso ChartPlans().MouseUp(Button, Shift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight, sChartID)
    End Function

    ''' <summary>The width of the chart's column of trade plan markers beside its price scale (the chart's plot manager is made here, on its picture).</summary>
    Public Function ChevronAreaWidth(ByVal sChartID As String, ByVal oPicture As IOTPicture, ByVal oDP As CNSDPBase) As Integer Implements IBrokerManager.ChevronAreaWidth
        If ChartPlans() Is Nothing Then Return 0
        Return ChartPlans().ChevronAreaWidth(sChartID, oPicture, oDP)
    End Function

#End Region

#Region "Elite trader"

    ' When the program publishes to the Elite trade server (goGlobals.OmniVestPublisher), the broker
    ' manager keeps its connection (CEliteTraderManager) and the default broker's accounts that trade
    ' into it, each with the Elite strategy it trades for.
    Private moEliteTrader As CEliteTraderManager
    Private mcolEliteAccounts As New SortedList(Of String, Integer)(StringComparer.CurrentCultureIgnoreCase)
    Private mdEliteRunStart As Date

    Public ReadOnly Property EliteConnected() As Boolean Implements IBrokerManager.EliteConnected
        Get
            Return moEliteTrader IsNot Nothing AndAlso moEliteTrader.Connected
        End Get
    End Property

    ''' <summary>Connects to the Elite trade server and checks the default broker's Elite accounts against it.</summary>
    Public Function ConnectToElite() As Boolean Implements IBrokerManager.ConnectToElite
        Dim sError As String = String.Empty
        If moEliteTrader Is Nothing OrElse Not moEliteTrader.ValidateConnection(sError) Then Return False
        RefreshEliteTraderAccounts()
        moEliteTrader.Connect(DefaultBroker, mcolEliteAccounts)
        Return EliteConnected
    End Function

    Public Sub EditEliteTraderSettings() Implements IBrokerManager.EditEliteTraderSettings
    End Sub

    ''' <summary>The default broker's accounts that trade into one of the user's Elite strategies.</summary>
    Public Sub RefreshEliteTraderAccounts() Implements IBrokerManager.RefreshEliteTraderAccounts
        If moEliteTrader Is Nothing Then Exit Sub
        Dim colAccounts As New SortedList(Of String, Integer)(StringComparer.CurrentCultureIgnoreCase)
        moEliteTrader.LoadEliteStrategies()
        moEliteTrader.GetEnabledEliteAccounts(DefaultBroker, colAccounts)
        mcolEliteAccounts = colAccounts
    End Sub

    ''' <summary>The Elite trade server's connection, once the brokerage is up, when the program publishes to it.</summary>
    Public Sub CreateEliteTraderDeferred() Implements IBrokerManager.CreateEliteTraderDeferred
        If moEliteTrader IsNot Nothing OrElse Not goGlobals.OmniVestPublisher Then Exit Sub
        moEliteTrader = New CEliteTraderManager(moOTUtility)
        ConnectToElite()
        moEliteTrader.mbEliteDeferredCompleted = True
    End Sub

    Public Function AccountTradedIntoElite(ByVal sAccount As String) As Boolean Implements IBrokerManager.AccountTradedIntoElite
        Return EliteConnected AndAlso mcolEliteAccounts.ContainsKey(sAccount)
    End Function

    Public Function EliteSupportsOrder(ByVal sAccount As String, ByVal nOrderType As IOrder.enuOrderType, ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByRef sReason As String) As Boolean Implements IBrokerManager.EliteSupportsOrder
        If Not AccountTradedIntoElite(sAccount) Then
            sReason = TL("The account %1 doesn't trade into Elite Trader.", sAccount)
            Return False
        End If
        Return moEliteTrader.SupportsOrder(nOrderType, sSymbol, nSymbolType, sReason)
    End Function

    ''' <summary>
    ''' Queues the order (with its position: the one given, else the account's open position in the
    ''' symbol) for the Elite trade server when its account trades into Elite.
    ''' </summary>
    Public Sub SendOrderAndPositionToOmniVest(ByVal oOrder As IOrder, ByVal oPosition As IPosition) Implements IBrokerManager.SendOrderAndPositionToOmniVest
        Dim sError As String = String.Empty
        If Not AccountTradedIntoElite(oOrder.AccountName) Then Exit Sub
        Dim nStrategyID As Integer = mcolEliteAccounts(oOrder.AccountName)
        If oPosition Is Nothing AndAlso DefaultBroker.OpenPositionCollection.ContainsPosition(oOrder.AccountName, oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType) Then
            oPosition = DefaultBroker.OpenPositionCollection.Position(oOrder.AccountName, oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType).Position(oOrder.Symbol, oOrder.SymbolType)
        End If
        If oPosition Is Nothing Then
            moEliteTrader.SaveEliteTraderOrder(oOrder, nStrategyID, False, False, sError)
        Else
            moEliteTrader.SaveEliteTraderOrderAndPosition(oOrder, oPosition, nStrategyID, False, False, sError)
        End If
    End Sub

    ''' <summary>The ID of the user's Elite strategy of that name; -1 (and why in sError) when there is none.</summary>
    Private Function EliteStrategyID(ByVal sStrategy As String, ByRef sError As String) As Integer
        Dim nCount As Integer
        Dim anIDs() As Integer = Nothing
        Dim asNames() As String = Nothing
        If moEliteTrader Is Nothing Then
            sError = TL("The Elite trade server is not connected.")
            Return -1
        End If
        If Not moEliteTrader.GetStrategyNames(nCount, anIDs, asNames, sError) OrElse asNames Is Nothing Then Return -1
        Dim nIndex As Integer = Array.FindIndex(asNames, Function(s) String.Equals(s, sStrategy, StringComparison.OrdinalIgnoreCase))
        If nIndex < 0 Then
            sError = TL("Elite Trader has no strategy %1 of yours.", sStrategy)
            Return -1
        End If
        Return anIDs(nIndex)
    End Function

    ''' <summary>A run of the strategy begins: the server hears of it, and the run's start is kept for its end.</summary>
    Public Function PublishStrategyStarted(ByVal sStrategy As String, ByRef sErrors As String) As Boolean Implements IBrokerManager.PublishStrategyStarted
        Dim nStrategyID As Integer = EliteStrategyID(sStrategy, sErrors)
        If nStrategyID < 0 Then Return False
        mdEliteRunStart = CUtility.UniversalTime(Now)
        Return moEliteTrader.PublishSystemStarted(nStrategyID, sErrors)
    End Function

    ''' <summary>The run ends: the server checks what it was sent since the start against its records.</summary>
    Public Function PublishStrategyFinished(ByVal sStrategy As String, ByVal sClientErrors As String, ByRef sServerErrors As String) As Boolean Implements IBrokerManager.PublishStrategyFinished
        Dim nStrategyID As Integer = EliteStrategyID(sStrategy, sServerErrors)
        If nStrategyID < 0 Then Return False
        Return moEliteTrader.PublishSystemFinished(nStrategyID, mdEliteRunStart, CUtility.UniversalTime(Now), New List(Of StrategyRunner.PublisherOrder), New List(Of StrategyRunner.PublisherPosition), sClientErrors, sServerErrors)
    End Function

#End Region

End Class
