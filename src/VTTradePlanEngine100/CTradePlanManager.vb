' Sets up and tears down a trade-plan manager that links a broker client, a data manager and an
' analyze manager. Initialize stores those references and builds the stop, plot, throttle and
' basket collections. It also fills the shared template cache on first use and reads the default
' template and the stop-override setting from the brokerage INI table. Only when a broker client
' is supplied does it subscribe to order and position events and start a periodic timer. Dispose
' works roughly in reverse: it flags disposal, stops the timer before updating plans, releases
' plots, forms and helpers, removes notifications and broker subscriptions, then clears its stored
' references.
Imports C1.Win.C1TrueDBGrid
Imports System.IO
Imports System.Math
Imports VTCore100.modCore
Imports VTGraphs100
Imports VTBrokerageUI100
Imports VTProcess100
Imports VTEditor100
Imports DravoNo
Imports VTVBA100
Imports VTIndicators100
Imports VTReportingEngine100
Imports DravoNo.CTradePlan
Imports EvveRen
Imports VTUtility100
Imports C1.Win.C1Chart3D

Partial Public Class CTradePlanManager
    Implements ITradePlanManager, IDisposable, IOrderEventsNotify, IPositionEventsNotify, IOTDataNotify, IOTDataNotifyTicks, INSAnalyzeNotify
    Private dStart As Date

    ''' <summary>
    ''' When this is Nothing, Initialize creates no active cache, subscribes to nothing and starts
    ''' no timer, and Dispose skips unadvising.
    ''' </summary>
    Private moClient As IBrokerClient
    Private moDataManager As IDataManager
    Private moAnalyzeManager As IAnalyzeManager
    Private moFulcrumManager As IFulcrumManager
    Private moOTUtility As IOTUtility
    Private moBrokerageDB As dao.Database
    Private mcolAllStops As SortedList
    ''' <summary>
    ''' Created only when a broker client is present, so it stays Nothing without one.
    ''' </summary>
    Private moActiveCache As CTradePlanCache

    'Constants
    Private Const UPDATE_DB_INTERVAL = 500
    Private Const INI_SECTION_TRADEPLANS = "TradePlans"
    Private Const INI_ITEM_STOP_MARKET_CONVERT = "Convert to Stop Market"
    Private Const INI_ITEM_ORDER_CONVERT = "Order Conversion"
    Private Const INI_ITEM_CONVERT_QUERY = "Ask for Order conversion"
    Private Const TRADE_PLAN_TABLE = "TradePlans"
    Private Const TEMPLATES_TABLE = "Templates"
    Public Const STRATEGY_TRADEPLAN As String = "(Strategy)"
    Public Const NO_TRADEPLAN As String = "(None)"
    'logging
    Private Const TRADE_THROTTLE_LOG As String = "TradeThrottle"
    Private Const TRADE_BASKET_LOG As String = "TradeBasket"
    Private Const THROTTLE_CHOKE_LOG As String = "ThrottleChoke"

    'forms
    Private WithEvents moTradeQuick As frmTradeQuick
    Private WithEvents moTradeManager As frmTradeManager
    Private WithEvents moTradePlanRemote As frmTradePlanSetupRemote
    Private WithEvents moTemplateManager As frmTemplateManager
    Private WithEvents moTemplateEditor As frmTemplateEditor
    Private moTradeQuickCopy As frmTradeQuick
    Private moTradeManagerCopy As frmTradeManager
    Private moTradePlanRemoteCopy As frmTradePlanSetupRemote
    Private moTemplateManagerCopy As frmTemplateManager
    Private moTemplateEditorCopy As frmTemplateEditor

    'TradeThrottle
    Private mcolThrottleTrades As SortedList(Of String, TypeThrottleTrade)
    Private WithEvents moTradeThrottle As frmTradeThrottle

    'TradeBasket
    Private mcolBasketTrades As SortedList(Of String, String)
    Private mcolFrmTradeBasket As List(Of frmTradeBasket)

    'memory management
    Private mbDisposing As Boolean

    'Curve Commissions
    Private mfCurveCommissions As Single

    'Default Template
    Private msDefaultTemplate As String

    'OmniPilot system - override stop requirements
    Private mbOverrideStopRequirement As Boolean

    ''' <summary>
    ''' Initialize sets this to market orders.
    ''' </summary>
    Private mnAutomaticOrderType As IOrder.enuOrderType

    'broker events
    Private msOrderHandle As String
    ''' <summary>
    ''' Together with msOrderHandle, passed to the Advise calls in Initialize and to the matching
    ''' Unadvise calls in Dispose, so both must refer to the same subscription.
    ''' </summary>
    Private msPositionHandle As String

    'positiontrades and OT Web
    Private moOTWeb As COTWeb
    ''' <summary>
    ''' Created with a 500 ms interval only when a broker client exists, and stopped and released by
    ''' Dispose before the final plan update.
    ''' </summary>
    Private WithEvents moUpdateDBTimer As Timers.Timer

    'Entry Plots
    Private mcolTradePlanPlots As SortedList

    'Broker SDK
    Private moVendorUtils As CVendorUtils
    Private moThreadSych As frmThreadSynch
    Private moSWLiveTradeServer As CSWLiveTradeServerAPI
    ''' <summary>
    ''' Created together with the active cache, so it is Nothing when there is no broker client.
    ''' </summary>
    Private mcolSWLiveTrades As Dictionary(Of String, Long)

    ''' <summary>
    ''' Releases resources in a fixed order: the timer stops before EnsurePlansAreUpdated, and the
    ''' form, plot and helper shutdowns run before the manager references they may use are cleared
    ''' at the end.
    ''' </summary>
    Private Sub Dispose() Implements IDisposable.Dispose
        Dim colBaskets As List(Of frmTradeBasket)
        Dim oGraph As IOTGraph
        Dim oBasket As frmTradeBasket

        ' Raised before anything else is released, so code running during teardown can check it.
        mbDisposing = True
        ' Stopping the timer first keeps it from firing during the final update or after the
        ' fields below are set to Nothing.
        If moUpdateDBTimer IsNot Nothing Then
            moUpdateDBTimer.Stop()
            moUpdateDBTimer.Close()
            moUpdateDBTimer.Dispose()
            moUpdateDBTimer = Nothing
        End If
        EnsurePlansAreUpdated()

        If mcolTradePlanPlots IsNot Nothing Then
            ' Each stored plot graph is terminated before the list itself is dropped.
            For Each oGraph In mcolTradePlanPlots.Values
                oGraph.Terminate()
            Next
            mcolTradePlanPlots = Nothing
        End If

        If moFulcrumManager IsNot Nothing Then
            ' The fulcrum manager is disposed through IDisposable; the cast throws if the instance
            ' does not implement it.
            CType(moFulcrumManager, IDisposable).Dispose()
            moFulcrumManager = Nothing
        End If

        If moTradeQuick IsNot Nothing Then
            moTradeQuick.Close()
            moTradeQuick = Nothing
        End If

        If moTradeSummary IsNot Nothing Then
            moTradeSummary.Close()
            moTradeSummary = Nothing
        End If

        If moTradeManager IsNot Nothing Then
            ' The trade manager form is shut down through its SessionClosed handler rather than
            ' closed here.
            moTradeManager_SessionClosed()
        End If

        If moTemplateManager IsNot Nothing Then
            moTemplateManager.Shutdown()
            moTemplateManager = Nothing
        End If

        If moTemplateEditor IsNot Nothing Then
            moTemplateEditor.Shutdown()
            moTemplateEditor = Nothing
        End If

        ' Both the bar and tick notifications registered for this manager are removed.
        If moDataManager IsNot Nothing Then
            moDataManager.RemoveNotify(Me)
            moDataManager.RemoveNotifyTicks(Me)
        End If

        If moAnalyzeManager IsNot Nothing Then
            moAnalyzeManager.UnNotify(Me)
        End If

        If moClient IsNot Nothing Then
            moClient.UnadviseOrderEvents(msOrderHandle)
            moClient.UnadvisePositionEvents(msPositionHandle)
        End If

        ' Baskets are closed from a copy, so the loop is unaffected if closing a form changes
        ' mcolFrmTradeBasket.
        colBaskets = New List(Of frmTradeBasket)(mcolFrmTradeBasket)
        For Each oBasket In colBaskets
            oBasket.Close()
            oBasket.Dispose()
        Next
        mcolFrmTradeBasket.Clear()
        colBaskets.Clear()

        If moOTWeb IsNot Nothing Then
            moOTWeb.Dispose()
            moOTWeb = Nothing
        End If

        If moVendorUtils IsNot Nothing Then
            moVendorUtils.Dispose()
            moVendorUtils = Nothing
        End If

        moActiveCache = Nothing
        moClient = Nothing
        moDataManager = Nothing
        moAnalyzeManager = Nothing
        moOTUtility = Nothing
        moBrokerageDB = Nothing
        mcolAllStops = Nothing
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Must run before the manager is used. bInitTradePlans has effect only when oClient is
    ''' supplied, because InitTradeplans is called inside the broker-client block.
    ''' </summary>
    Private Sub Initialize(ByVal oClient As IBrokerClient, ByVal oDataManager As IDataManager, ByVal oAnalyzeManager As IAnalyzeManager, ByVal oOTUtility As IOTUtility, ByVal oBrokerageDB As dao.Database, ByVal bInitTradePlans As Boolean)
        Dim colNames As List(Of String)
        Dim oDir As DirectoryInfo
        ' Settings come from the INI table in the brokerage database, and this object is disposed
        ' once the two settings below are read.
        Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())

        oDir = New DirectoryInfo(CTradePlanUtils.TemplatePath)
        mcolAllStops = New SortedList
        mcolTradePlanPlots = New SortedList
        mcolThrottleTrades = New SortedList(Of String, TypeThrottleTrade)
        mcolBasketTrades = New SortedList(Of String, String)
        moClient = oClient
        moDataManager = oDataManager
        moAnalyzeManager = oAnalyzeManager
        moOTUtility = oOTUtility
        moBrokerageDB = oBrokerageDB
        mfCurveCommissions = 0
        moFulcrumManager = New CFulcrumManager(moClient, Me, moOTUtility, moDataManager, moAnalyzeManager, CDBUtils.BrokerageDBPath())

        If Not oDir.Exists Then
            oDir.Create()
        End If

        UpdateSDKCollections()

        ' The template cache is module-level and shared, so only the first manager to initialize
        ' fills it and later instances reuse it.
        If modTradePlanEngine.gcolTemplates Is Nothing Then
            modTradePlanEngine.gcolTemplates = New SortedList(Of String, ITradePlanTemplate)
            CacheTemplates()
        End If

        msDefaultTemplate = oIni.LoadData(INI_SECTION_TRADEPLANS, INI_ITEM_DEFAULT_PLAN, "")
        ' If the saved default template has no file, the first name from TemplateNames is used
        ' instead when at least one template exists.
        If Not File.Exists(CTradePlanUtils.TemplatePath & msDefaultTemplate & CTradePlanUtils.TemplateExtension) Then
            colNames = TemplateNames()
            ' With no templates at all, the saved name is kept even though its file does not
            ' exist.
            If colNames.Count > 0 Then
                msDefaultTemplate = colNames(0)
            End If
        End If

        ' False is supplied as the default when the setting has not been stored.
        mbOverrideStopRequirement = oIni.LoadData("Brokerage Options", "OmniPilotOverrideRequirements", False)
        oIni.Dispose()

        mnAutomaticOrderType = IOrder.enuOrderType.otMarket

        If moClient IsNot Nothing Then
            moActiveCache = New CTradePlanCache
            mcolSWLiveTrades = New Dictionary(Of String, Long)
            ' The handles receive the subscriptions that Dispose later ends.
            moClient.AdviseOrderEvents(Me, msOrderHandle)
            moClient.AdvisePositionEvents(Me, msPositionHandle)
            If bInitTradePlans Then
                InitTradeplans()
            End If
            ' The timer starts only after the subscriptions and the optional plan initialization
            ' are done.
            moUpdateDBTimer = New Timers.Timer(UPDATE_DB_INTERVAL)
            moUpdateDBTimer.Start()
        End If
    End Sub
End Class
