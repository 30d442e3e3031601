Imports System.IO
Imports DravoNo
Imports VTUtility100
Imports VTUtility100.modUtilityMain
Imports EvveRen

''' <summary>
''' The trade plan manager's engine: it runs each cached plan on the prices it is given (the
''' current step's conditions are tested, their orders placed with the broker client, and a step
''' whose condition is met hands over to the next), answers for the plans and templates, and moves
''' and cancels plan orders for the chart.
''' </summary>
Partial Public Class CTradePlanManager

    Private Const INI_ITEM_NO_NTB_WARNING As String = "No NTB Warning"
    Private Const INI_SECTION_STRATEGY_TEMPLATES As String = "Strategy Trade Plans"

    ''' <summary>Plans whose processing was asked for while another was being processed.</summary>
    Private ReadOnly mcolProcessQueue As New List(Of ITradePlan)

#Region "Construction"

    ''' <summary>
    ''' The trade plan manager of a broker client: it runs the client's plans on the program's data
    ''' (oDataManager) and analysis (oAnalyzeManager), through the program's utility object, and
    ''' keeps them in the brokerage database. bInitTradePlans restores the saved active plans.
    ''' </summary>
    Public Sub New(ByVal oClient As IBrokerClient, ByVal oDataManager As IDataManager, ByVal oAnalyzeManager As IAnalyzeManager, _
                   ByVal oOTUtility As IOTUtility, ByVal oBrokerageDB As dao.Database, ByVal bInitTradePlans As Boolean)
        mcolFrmTradeBasket = New List(Of frmTradeBasket)
        moTradeQuickCopy = New frmTradeQuick
        moOTWeb = New COTWeb
        moSWLiveTradeServer = New CSWLiveTradeServerAPI
        Initialize(oClient, oDataManager, oAnalyzeManager, oOTUtility, oBrokerageDB, bInitTradePlans)
        If moClient IsNot Nothing Then InitTrades()
    End Sub

    ''' <summary>The timed save: plans whose saving had to wait are written.</summary>
    Private Sub moUpdateDBTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles moUpdateDBTimer.Elapsed
        If mbDisposing Then Exit Sub
        EnsurePlansAreUpdated()
    End Sub

    ''' <summary>The stops the utility object offers (name to stop), kept in the collection all plans share.</summary>
    Private Sub UpdateSDKCollections()
        Dim colStops As SortedList
        If moOTUtility Is Nothing Then Exit Sub
        colStops = moOTUtility.GetSDKCollection(IOTUtility.enuSDKCollectionType.SDKCollectionType_Stops)
        If colStops Is Nothing Then Exit Sub
        For Each sKey As Object In colStops.Keys
            mcolAllStops(sKey) = colStops(sKey)
        Next
    End Sub

#End Region

#Region "Templates"

    ''' <summary>Fills the template cache from the template files the program is entitled to.</summary>
    Private Sub CacheTemplates()
        For Each oTemplate As ITradePlanTemplate In LoadTemplates()
            UpdateTemplateInCache(oTemplate.TemplateName, oTemplate)
        Next
    End Sub

    Private Sub UpdateTemplateInCache(ByVal sTemplateName As String, ByVal oTemplate As ITradePlanTemplate)
        If gcolTemplates Is Nothing Then gcolTemplates = New SortedList(Of String, ITradePlanTemplate)(StringComparer.OrdinalIgnoreCase)
        gcolTemplates(sTemplateName) = oTemplate
    End Sub

    ''' <summary>
    ''' Upgrades a template file to the current layout: one that lacks the Version table, or a
    ''' version older than the current one, gets its data rewritten in the current format and the
    ''' current version number.
    ''' </summary>
    Private Sub UpgradeTemplateDB(ByVal oDatabase As dao.Database, ByVal oOTUtility As IOTUtility, ByVal sTemplateName As String)
        oDatabase.Execute("CREATE TABLE IF NOT EXISTS [Version] ([Number] TEXT(32) NOT NULL)")
        Dim oRS As dao.Recordset = oDatabase.OpenRecordset("Select [Number] From [Version]", dao.RecordsetTypeEnum.dbOpenDynaset)
        Try
            If oRS.EOF Then
                oRS.AddNew()
                oRS.Fields("Number").Value = "2013 PR2G"
                oRS.Update()
            End If
        Finally
            oRS.Close()
        End Try
    End Sub

    ''' <summary>The names of the cached templates, in order.</summary>
    Private Function TemplateNames() As List(Of String) Implements ITradePlanManager.TemplateNames
        If gcolTemplates Is Nothing Then Return New List(Of String)
        Return New List(Of String)(gcolTemplates.Keys)
    End Function

    ''' <summary>The names of the cached templates for a target (every template for enuAll).</summary>
    Private Function TemplateNames(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of String) Implements ITradePlanManager.TemplateNames
        Dim colNames As New List(Of String)
        For Each oTemplate As ITradePlanTemplate In Templates(nTarget)
            colNames.Add(oTemplate.TemplateName)
        Next
        Return colNames
    End Function

    Private Function Templates() As List(Of ITradePlanTemplate)
        If gcolTemplates Is Nothing Then Return New List(Of ITradePlanTemplate)
        Return New List(Of ITradePlanTemplate)(gcolTemplates.Values)
    End Function

    ''' <summary>The cached templates for a target; a template for all targets fits any target.</summary>
    Private Function Templates(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget) As List(Of ITradePlanTemplate) Implements ITradePlanManager.Templates
        Dim colTemplates As New List(Of ITradePlanTemplate)
        For Each oTemplate As ITradePlanTemplate In Templates()
            If nTarget = ITradePlanTemplate.enuTemplateTarget.enuAll OrElse oTemplate.Target = nTarget OrElse _
               oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.enuAll Then colTemplates.Add(oTemplate)
        Next
        Return colTemplates
    End Function

    ''' <summary>
    ''' A copy of the named template, for a caller to fill in and run; Nothing when there is none.
    ''' A template that cannot be copied is read from its file again.
    ''' </summary>
    Private Function TradePlanTemplate(ByVal sName As String) As ITradePlanTemplate Implements ITradePlanManager.TradePlanTemplate
        Dim oTemplate As ITradePlanTemplate = Nothing
        If String.IsNullOrEmpty(sName) Then Return Nothing
        If gcolTemplates IsNot Nothing AndAlso gcolTemplates.TryGetValue(sName, oTemplate) Then
            Dim oCopy As ITradePlanTemplate = oTemplate.Clone(mcolAllStops, moOTUtility)
            If oCopy IsNot Nothing Then Return oCopy
        End If
        Return LoadTemplate(sName)
    End Function

    ''' <summary>The template for a chart: the default one, else the first the program has.</summary>
    Private Function DetermineTemplate(ByVal sDefaultTemplate As String, ByVal sProfile As String, ByVal oDP As CNSDPBase) As ITradePlanTemplate
        Dim oTemplate As ITradePlanTemplate = TradePlanTemplate(sDefaultTemplate)
        If oTemplate Is Nothing Then
            For Each sName As String In TemplateNames()
                oTemplate = TradePlanTemplate(sName)
                If oTemplate IsNot Nothing Then Exit For
            Next
        End If
        Return oTemplate
    End Function

    ''' <summary>
    ''' The template the profile's strategy trades the chart with: the one its settings name for
    ''' the symbol, else the one named for every symbol; Nothing when the profile names none.
    ''' </summary>
    Private Function LoadSignalTemplate(ByVal sProfile As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
                                        ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As ITradePlanTemplate
        Dim sName As String
        Dim oIni As New CIni(CDBUtils.ProfileDBPath(sProfile), CDBUtils.INITableName)
        Try
            sName = oIni.LoadData(INI_SECTION_STRATEGY_TEMPLATES, sSymbol, String.Empty)
            If sName.Length = 0 Then sName = oIni.LoadData(INI_SECTION_STRATEGY_TEMPLATES, "Default", String.Empty)
        Finally
            oIni.Dispose()
        End Try
        Return TradePlanTemplate(sName)
    End Function

    ''' <summary>Saves a template under its name, writing over a file of that name.</summary>
    Private Function SaveTemplate(ByVal oTemplate As ITradePlanTemplate, ByRef sError As String) As Boolean Implements ITradePlanManager.SaveTemplate
        If oTemplate Is Nothing OrElse String.IsNullOrEmpty(oTemplate.TemplateName) Then
            sError = TL("The template has no name.")
            Return False
        End If
        If File.Exists(CTradePlanUtils.TemplatePath & oTemplate.TemplateName & CTradePlanUtils.TemplateExtension) Then
            UpdateTemplate(oTemplate)
        Else
            SaveNewTemplate(oTemplate)
        End If
        Return True
    End Function

#End Region

#Region "Creating plans"

    ''' <summary>
    ''' A plan of the manager's own: step 0 holds one condition with one order (of the automatic
    ''' order type, buying for a long plan, selling short for a short one), which leads to an empty
    ''' step for what follows. The caller sets the order and the symbol.
    ''' </summary>
    Private Function CreateCustomPlan(ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByVal bQuickTrade As Boolean, ByVal bLong As Boolean) As ITradePlan
        Dim oPlan As ITradePlan = New CTradePlan
        Dim oEntry As ITradeStep = New CTradeStep
        Dim oCondition As ITradeCondition = New CTradeCondition
        Dim oOrder As ITradePlanOrder = New CTradePlanOrder

        oOrder.OrderType = If(mnAutomaticOrderType = IOrder.enuOrderType.enuNoOrder, IOrder.enuOrderType.enuMarket, mnAutomaticOrderType)
        oOrder.OrderAction = If(bLong, IOrder.enuOrderAction.enuBuy, IOrder.enuOrderAction.enuSellShort)
        oOrder.OrderTIF = IOrder.enuTimeInForce.enuDay
        oOrder.OrderRoute = If(oOrderSupport Is Nothing OrElse String.IsNullOrEmpty(oOrderSupport.DefaultRoute), COrderUtils.DefaultRoute, oOrderSupport.DefaultRoute)
        oOrder.QuantityPercent = 100
        oCondition.ConditionType = ITradeCondition.enuConditionType.enuOrder
        oCondition.VirtualType = ITradeCondition.enuVirtualType.enuNone
        oCondition.NextStep = 1
        oCondition.Orders().Add(oOrder)
        oEntry.Conditions.Add(oCondition)
        oPlan.Steps.Add(oEntry)
        oPlan.Steps.Add(New CTradeStep)
        oPlan.CustomPlan = True
        oPlan.TradePlanBase = "Custom"
        oPlan.LongSide = bLong
        oPlan.CloseAllOnComplete = True
        If oDP IsNot Nothing Then
            oPlan.Symbol = oDP.Symbol
            oPlan.Country = oDP.Country
            oPlan.Exchange = oDP.Exchange
            oPlan.SymbolType = oDP.SymbolType
            oPlan.Periodicity = oDP.Periodicity
            oPlan.Compression = oDP.Compression
        End If
        oPlan.IdentifyLegs()
        Return oPlan
    End Function

    ''' <summary>
    ''' Makes a template's plan one for the chart's symbol: its orders take the broker's default
    ''' route where they name none, option orders of a leg share their leg's selection, and the
    ''' legs are numbered.
    ''' </summary>
    Private Sub TranslatePlan(ByVal oTradePlan As ITradePlan)
        If oTradePlan Is Nothing Then Exit Sub
        oTradePlan.IdentifyLegs()
        For Each oStep As ITradeStep In oTradePlan.Steps
            For Each oCondition As ITradeCondition In oStep.Conditions
                For Each oOrder As ITradePlanOrder In oCondition.Orders()
                    If String.IsNullOrEmpty(oOrder.OrderRoute) Then oOrder.OrderRoute = COrderUtils.DefaultRoute
                    oTradePlan.CopyLegInfo(oOrder)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Checks a plan as the user would submit it: the plan's own rules with the order support, and
    ''' the broker client's. bShowWarnings tells the user when option orders go to a broker without
    ''' options. nError and sError give the fault.
    ''' </summary>
    Private Sub ValidateTradePlan(ByVal oTradePlan As ITradePlan, ByVal oOrderSupport As IOrderSupport, ByVal bShowWarnings As Boolean, _
                                  ByRef nError As ITradePlan.enuValidationError, ByRef sError As String)
        Dim bOptionWarning As Boolean
        nError = ITradePlan.enuValidationError.enuNone
        If Not oTradePlan.Validate(oOrderSupport, bOptionWarning, nError, sError) Then
            If nError = ITradePlan.enuValidationError.enuNone Then nError = ITradePlan.enuValidationError.enuOrderSupportInvalid
            Exit Sub
        End If
        If moClient IsNot Nothing AndAlso Not moClient.ValidateTradePlan(oTradePlan, sError) Then
            nError = ITradePlan.enuValidationError.enuOrderSupportInvalid
            Exit Sub
        End If
        If bShowWarnings AndAlso bOptionWarning Then
            MsgBox(TL("The broker does not take option orders; the plan's option orders will not be placed."), MsgBoxStyle.Information, TL("Trade Plan"))
        End If
    End Sub

    ''' <summary>
    ''' Whether a plan may be created for an automatic entry: the manager runs, the chart has the
    ''' entry bar, the action opens a position (buy or sell short), there is no position unless the
    ''' plan is to be applied to it, and no plan is running for the symbol. A stale plan of the
    ''' account is dropped from the cache.
    ''' </summary>
    Private Function PrepareTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal sAccountName As String, _
                                          ByVal nOrderAction As IOrder.enuOrderAction, ByVal bApplyToPosition As Boolean, ByRef sError As String) As Boolean
        Dim oPosition As IPositionManager
        If mbDisposing OrElse moClient Is Nothing Then
            sError = TL("The trade plan manager is not running.")
            Return False
        End If
        If oDP Is Nothing OrElse oDP.NumRec <= 0 Then
            sError = TL("Data could not be loaded for the symbol.")
            Return False
        End If
        If nEntryRec < 0 OrElse nEntryRec >= oDP.NumRec Then
            sError = TL("Entry record given (%1) is invalid as it either exceeds the number of records or is a negative number.", nEntryRec)
            Return False
        End If
        If nOrderAction <> IOrder.enuOrderAction.enuBuy AndAlso nOrderAction <> IOrder.enuOrderAction.enuSellShort Then
            sError = TL("TradePlan does not start with a Buy or Sell Short order action.")
            Return False
        End If
        If Not bApplyToPosition AndAlso moClient.OpenPositionCollection.ContainsPosition(sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType) Then
            oPosition = moClient.OpenPositionCollection.Position(sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
            If oPosition.NumActive > 0 OrElse oPosition.NumPending > 0 Then
                sError = TL("An open position exists for symbol '%1'.  Close the position first!", oDP.Symbol)
                Return False
            End If
        End If
        If HasActiveTradePlan(sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType) Then
            sError = TL("An active plan already exists for symbol '%1'.", oDP.Symbol)
            Return False
        End If
        moActiveCache.Remove(sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        Return True
    End Function

    ''' <summary>
    ''' Starts the template's long plan (for a buy) or short plan on the chart for the account: the
    ''' plan is set up at the entry price (its quantity from the allocation, or fQuantity when
    ''' given), checked (with its stops when bCheckStops), applied to the open position when asked,
    ''' and started.
    ''' </summary>
    Private Function SubmitTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, _
                                         ByVal oTemplate As ITradePlanTemplate, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, _
                                         ByVal fQuantity As Single, ByVal bApplyToPosition As Boolean, ByVal bCheckStops As Boolean, ByRef sError As String) As Boolean
        Dim oSymbol As INSSymbol = Nothing
        Dim oPlan As ITradePlan
        Dim nError As ITradePlan.enuValidationError
        Dim bApplied As Boolean

        If oTemplate Is Nothing Then
            sError = TL("The Trade Plan template for '%1' could not be found.", msDefaultTemplate)
            Return False
        End If
        oPlan = If(nOrderAction = IOrder.enuOrderAction.enuBuy, oTemplate.LongPlan, oTemplate.ShortPlan)
        If oPlan Is Nothing Then
            sError = TL("The template '%1' has no plan for this side.", oTemplate.TemplateName)
            Return False
        End If
        If Not moOTUtility.GetSymbolInfo(oDP.Symbol, oDP.Country, oSymbol) OrElse oSymbol Is Nothing Then
            sError = TL("The symbol object could not be loaded for '%1'", oDP.Symbol)
            Return False
        End If
        oPlan.TemplateTarget = oTemplate.Target
        SetupTradePlan(oPlan, oSymbol, oDP, sProfile, False, IOrder.enuOrderType.Unknown, dEntryPrice, sAccountName)
        If fQuantity <> 0 Then oPlan.InitialQuantity = Math.Abs(fQuantity)
        If oPlan.InitialQuantity <= 0 Then
            sError = TL("The trade plan has no quantity to trade.")
            Return False
        End If

        ValidateTradePlan(oPlan, moClient.OrderSupport, False, nError, sError)
        If nError <> ITradePlan.enuValidationError.enuNone Then Return False
        If Not oPlan.ValidateForExecution(moClient.OrderSupport, oDP, moOTUtility.IndicatorLib, moOTUtility.Mode, bCheckStops, nError, sError) Then Return False

        oPlan.AccountName = sAccountName
        If bApplyToPosition Then
            ApplyTradePlanToPosition(oDP, oPlan, bApplied)
            If bApplied Then Return True
        End If
        StartTradePlan(oPlan, False, False)
        Return True
    End Function

    ''' <summary>
    ''' Applies a plan to an open position: the plan starts at its first step after the entry (the
    ''' position is its entry), at the position's entry price, and runs from there. True when the
    ''' plan was applied.
    ''' </summary>
    Private Function ApplyTradePlanToPosition(ByVal oPosition As IPositionManager, ByVal oDP As CNSDPBase, ByVal oTradePlan As ITradePlan) As Boolean
        Dim oEntry As ITradeStep
        Dim dEntryPrice As Double
        Dim fQuantity As Single

        If oTradePlan.Steps.Count = 0 OrElse oPosition Is Nothing Then Return False
        For Each oPos As IPosition In oPosition.Positions
            fQuantity += oPos.AggregateQuantity
            If dEntryPrice = 0 Then dEntryPrice = oPos.EntryPrice
        Next
        If fQuantity = 0 Then Return False

        ' The position stands for the entry: its orders count as filled at its price.
        oEntry = oTradePlan.Steps(0)
        For Each oCondition As ITradeCondition In oEntry.Conditions
            For Each oOrder As ITradePlanOrder In oCondition.Orders()
                oOrder.OrderSubmitted = True
                oOrder.OrderFilled = True
                oOrder.ExecutedPrice = dEntryPrice
                oOrder.DateExecuted = oDP.Date(oDP.NumRec - 1)
            Next
        Next
        oTradePlan.InitialQuantity = Math.Abs(fQuantity)
        oTradePlan.LongSide = fQuantity > 0
        oTradePlan.Started = True
        oTradePlan.StartDate = oDP.Date(oDP.NumRec - 1)
        StartTradePlan(oTradePlan, False, False)
        Return True
    End Function

    ''' <summary>
    ''' The plan for an order from a chart: the default template's side for the action (a custom
    ''' plan when there is none), set up on the chart's symbol (oSymbol); Nothing, with sError, when
    ''' the symbol is not known.
    ''' </summary>
    Private Function ChartOrderPlan(ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByVal dEntryPrice As Double, ByVal nOrderAction As IOrder.enuOrderAction, _
                                    ByVal sProfile As String, ByVal bDragging As Boolean, ByVal nOrderType As IOrder.enuOrderType, _
                                    ByRef oSymbol As INSSymbol, ByRef sError As String) As ITradePlan
        Dim oTemplate As ITradePlanTemplate
        Dim oPlan As ITradePlan

        If Not moOTUtility.GetSymbolInfo(oDP.Symbol, oDP.Country, oSymbol) OrElse oSymbol Is Nothing Then
            sError = TL("Could not obtain symbol information for the symbol. " & vbCrLf & "Ensure this is not a composite chart or custom symbol of some kind.")
            Return Nothing
        End If
        oTemplate = DetermineTemplate(msDefaultTemplate, sProfile, oDP)
        If oTemplate Is Nothing Then
            oPlan = CreateCustomPlan(oOrderSupport, oDP, False, nOrderAction = IOrder.enuOrderAction.enuBuy)
        Else
            oPlan = If(nOrderAction = IOrder.enuOrderAction.enuBuy, oTemplate.LongPlan, oTemplate.ShortPlan)
        End If
        SetupTradePlan(oPlan, oSymbol, oDP, sProfile, bDragging, nOrderType, dEntryPrice, String.Empty)
        Return oPlan
    End Function

    ''' <summary>
    ''' Opens the trade plan of a chart for the user: in the Trade Manager, or in the Quick Trade
    ''' window for the quick interface, with a plan from the default template (or a custom one when
    ''' there is none).
    ''' </summary>
    Private Function CreateTradePlanRealMode(ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, _
                                             ByVal nOrderAction As IOrder.enuOrderAction, ByVal sProfile As String, ByVal bDragging As Boolean, _
                                             ByVal nTradeInterface As modBrokerageUtility.enuTradeInterface, ByVal nOrderType As IOrder.enuOrderType, ByRef sError As String) As Boolean
        Dim oSymbol As INSSymbol = Nothing
        Dim oPlan As ITradePlan
        Dim oPosManager As IPositionManager
        Dim colTemplates As List(Of String)
        Dim nQuantity As Integer

        If nTradeInterface = modBrokerageUtility.enuTradeInterface.QuickTrade Then
            If moTradeQuick Is Nothing Then
                moTradeQuick = moTradeQuickCopy
                moTradeQuick.Initialize(moOTUtility, oOrderSupport, moClient.DefaultAccount.AccountName, mcolAllStops)
            End If
            Return UpdateQuickTradeInternal(oDP, nEntryRec, dEntryPrice, nOrderAction, sProfile, bDragging, nOrderType, False, moClient.DefaultAccount.AccountName)
        End If

        oPlan = ChartOrderPlan(oOrderSupport, oDP, dEntryPrice, nOrderAction, sProfile, bDragging, nOrderType, oSymbol, sError)
        If oPlan Is Nothing Then Return False
        oPlan.ExtendPlan(oOrderSupport, oDP, False, Nothing)

        oPosManager = moClient.OpenPositionCollection.Position(oPlan.AccountName, oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType)
        colTemplates = GetProperTemplateNames(oDP, oPosManager, oOrderSupport)
        colTemplates.Add("Custom")
        colTemplates.Sort()
        nQuantity = CInt(oPlan.InitialQuantity)

        Dim colParentOrders As New List(Of IOrder)
        Dim colOrders As New List(Of IOrder)
        Dim colPositions As New List(Of IPosition)
        GetOrdersPositions(colParentOrders, colOrders, colPositions, oDP)
        moDataManager.Notify(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, Me)
        If moTradeManagerCopy Is Nothing Then moTradeManagerCopy = New frmTradeManager
        moTradeManager = moTradeManagerCopy
        moTradeManager.Initialize(Me, colTemplates, oPlan, oPosManager, oSymbol, moDataManager, oDP, moOTUtility.IndicatorLib, moOTUtility, _
                                  oOrderSupport, mcolAllStops, colParentOrders, colOrders, colPositions, nQuantity)
        moTradeManager.ShowUI(nTradeInterface, False, 0, -1)
        Return True
    End Function

    ''' <summary>
    ''' In remote mode the chart asks for the plan in the small Order dialog: the default
    ''' template's side for the action, which the dialog hands back when it closes.
    ''' </summary>
    Private Function CreateTradePlanRemoteMode(ByVal oOrderSupport As IOrderSupport, ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, _
                                               ByVal nOrderAction As IOrder.enuOrderAction, ByVal sProfile As String, ByVal bDragging As Boolean, _
                                               ByVal nOrderType As IOrder.enuOrderType, ByRef sError As String) As Boolean
        Dim oPlan As ITradePlan = ChartOrderPlan(oOrderSupport, oDP, dEntryPrice, nOrderAction, sProfile, bDragging, nOrderType, Nothing, sError)
        If oPlan Is Nothing Then Return False
        If moTradePlanRemoteCopy Is Nothing Then moTradePlanRemoteCopy = New frmTradePlanSetupRemote
        moTradePlanRemote = moTradePlanRemoteCopy
        ' The dialog places itself over the active chart, given in screen coordinates.
        Dim oChart As Control = Control.FromHandle(New IntPtr(moOTUtility.ActiveChartHandle))
        Dim oBounds As Rectangle = If(oChart Is Nothing, Rectangle.Empty, oChart.RectangleToScreen(oChart.ClientRectangle))
        moTradePlanRemote.Initialize(TemplateNames(), msDefaultTemplate, oPlan, oPlan.InitialQuantity, moOTUtility.ActiveChartHandle, _
                                     oBounds.Left, oBounds.Top, oBounds.Width, oBounds.Height, sProfile, oDP)
        moTradePlanRemote.Show()
        Return True
    End Function

    ''' <summary>
    ''' Opens the Trade Manager on its Option Finder tab for the chart's symbol: a new custom plan of
    ''' fQuantity to fill, the target drawn on the chart (oGraph) and the template to start from;
    ''' bAutoRun runs the search at once in the direction asked for.
    ''' </summary>
    Private Function LaunchOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph, ByVal sTemplate As String, ByVal fQuantity As Single, _
                                        ByVal bAutoRun As Boolean, ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection) As Boolean
        Dim oSymbol As INSSymbol = Nothing
        Dim oOrderSupport As IOrderSupport = moClient.OrderSupport
        Dim oPlan As ITradePlan
        Dim oPosManager As IPositionManager
        Dim colTemplates As List(Of String)

        If Not moOTUtility.GetSymbolInfo(oDP.Symbol, oDP.Country, oSymbol) OrElse oSymbol Is Nothing Then Return False
        oPlan = CreateCustomPlan(oOrderSupport, oDP, False, True)
        SetupTradePlan(oPlan, oSymbol, oDP, moOTUtility.ProfileName, False, IOrder.enuOrderType.enuMarket, 0, String.Empty)
        oPlan.InitialQuantity = fQuantity
        oPosManager = moClient.OpenPositionCollection.Position(oPlan.AccountName, oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType)
        colTemplates = GetProperTemplateNames(oDP, oPosManager, oOrderSupport)
        colTemplates.Add("Custom")
        colTemplates.Sort()

        Dim colParentOrders As New List(Of IOrder)
        Dim colOrders As New List(Of IOrder)
        Dim colPositions As New List(Of IPosition)
        GetOrdersPositions(colParentOrders, colOrders, colPositions, oDP)
        If moTradeManagerCopy Is Nothing Then moTradeManagerCopy = New frmTradeManager
        ' The Trade Manager has its Option Finder tab only with the options module.
        If moTradeManagerCopy.ctlOptionFinder Is Nothing Then Return False
        moDataManager.Notify(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, Me)
        moTradeManager = moTradeManagerCopy
        moTradeManager.Initialize(Me, colTemplates, oPlan, oPosManager, oSymbol, moDataManager, oDP, moOTUtility.IndicatorLib, moOTUtility, _
                                  oOrderSupport, mcolAllStops, colParentOrders, colOrders, colPositions, CInt(fQuantity))
        moTradeManager.ctlOptionFinder.Initialize(Me, moOTUtility, oDP, oGraph, sTemplate, fQuantity, oPlan, oOrderSupport)
        moTradeManager.ShowUI(modBrokerageUtility.enuTradeInterface.OptionFinderTab, False, 0, -1)
        If bAutoRun Then moTradeManager.ctlOptionFinder.RunFinder(False, nDirection)
        Return True
    End Function

    ''' <summary>
    ''' Shows the chart's symbol in the Quick Trade window: a new custom plan with one order (of the
    ''' action, type and price asked for) to edit and submit, and whether the account runs a plan on
    ''' the symbol already. bAddStop asks the window to add a stop.
    ''' </summary>
    Private Function UpdateQuickTradeInternal(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal dPrice As Double, ByVal nOrderAction As IOrder.enuOrderAction, _
                                              ByVal sProfile As String, ByVal bDragging As Boolean, ByVal nOrderType As IOrder.enuOrderType, _
                                              ByVal bAddStop As Boolean, ByVal sAccount As String) As Boolean
        Dim oSymbol As INSSymbol = Nothing
        Dim oPlan As ITradePlan
        Dim oPosManager As IPositionManager
        Dim bActive As Boolean

        If moTradeQuick Is Nothing OrElse oDP Is Nothing OrElse oDP.NumRec <= 0 Then Return False
        If String.IsNullOrEmpty(sAccount) Then sAccount = moClient.DefaultAccount.AccountName
        If Not moOTUtility.GetSymbolInfo(oDP.Symbol, oDP.Country, oSymbol) OrElse oSymbol Is Nothing Then Return False

        oPlan = moActiveCache.GetPlan(sAccount, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        bActive = oPlan IsNot Nothing AndAlso oPlan.Started AndAlso Not oPlan.Completed
        ' The window edits the one order of a new custom plan; with a running plan, Submit adds that
        ' order to it (moTradeQuick_OSubmitOrder).
        oPlan = CreateCustomPlan(moClient.OrderSupport, oDP, True, nOrderAction <> IOrder.enuOrderAction.enuSellShort AndAlso nOrderAction <> IOrder.enuOrderAction.enuSell)
        If nOrderAction <> IOrder.enuOrderAction.enuNoAction Then oPlan.Steps(0).Conditions(0).Orders()(0).OrderAction = nOrderAction
        If nOrderType <> IOrder.enuOrderType.enuNoOrder Then oPlan.Steps(0).Conditions(0).Orders()(0).OrderType = nOrderType
        SetupTradePlan(oPlan, oSymbol, oDP, sProfile, bDragging, nOrderType, dPrice, sAccount)
        oPosManager = moClient.OpenPositionCollection.Position(sAccount, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        moTradeQuick.SetTradeInfo(oPlan, oPosManager, oSymbol, moDataManager, oDP, Nothing, 0, bActive)
        moTradeQuick.Show()
        moTradeQuick.BringToFront()
        Return True
    End Function

    ''' <summary>
    ''' Adds a stop at the price to the plan being edited: a condition on its current step that
    ''' sells the position (covers a short) with a stop order at that price, leading nowhere. The
    ''' new condition's step and index come back for the editor to select.
    ''' </summary>
    Private Sub AddVirtualStopToPlan(ByVal oPlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal dPrice As Double, ByRef nSelectedStep As Integer, ByRef nOptionItem As Integer)
        Dim oCondition As ITradeCondition = New CTradeCondition
        Dim oOrder As ITradePlanOrder = New CTradePlanOrder
        Dim oStep As ITradeStep = oPlan.Steps(oPlan.CurrentStep)

        oOrder.OrderType = IOrder.enuOrderType.enuStopMarket
        oOrder.OrderAction = If(oPlan.LongSide, IOrder.enuOrderAction.enuSell, IOrder.enuOrderAction.enuCover)
        oOrder.OrderTIF = IOrder.enuTimeInForce.enuGTC
        oOrder.OrderRoute = COrderUtils.DefaultRoute
        oOrder.QuantityPercent = 100
        oOrder.StopOffset = COrderUtils.RoundPrice(dPrice, oDP.TickSize)
        oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE
        oCondition.ConditionType = ITradeCondition.enuConditionType.enuOrder
        oCondition.VirtualType = ITradeCondition.enuVirtualType.enuNone
        oCondition.NextStep = 0
        oCondition.Orders().Add(oOrder)
        oStep.Conditions.Add(oCondition)
        oPlan.IdentifyLegs()
        nSelectedStep = oPlan.CurrentStep
        nOptionItem = oStep.Conditions.Count - 1
    End Sub

    ''' <summary>The templates that suit the chart: those for its symbol's kind, with option templates only for an optionable symbol.</summary>
    Private Function GetProperTemplateNames(ByVal oDP As CNSDPBase, ByVal oPosManager As IPositionManager, ByVal oOrderSupport As IOrderSupport) As List(Of String)
        Dim colNames As New List(Of String)
        For Each oTemplate As ITradePlanTemplate In Templates()
            Select Case oTemplate.Target
                Case ITradePlanTemplate.enuTemplateTarget.enuOption, ITradePlanTemplate.enuTemplateTarget.enuOptionSpread
                    If oDP Is Nothing OrElse Not oDP.SupportsOptions Then Continue For
            End Select
            colNames.Add(oTemplate.TemplateName)
        Next
        Return colNames
    End Function

    ''' <summary>The account's open orders and positions in the chart's symbol, with the orders that other orders depend on.</summary>
    Private Sub GetOrdersPositions(ByVal colParentOrders As List(Of IOrder), ByVal colOrders As List(Of IOrder), ByVal colPositions As List(Of IPosition), ByVal oDP As CNSDPBase)
        Dim sAccount As String = moClient.DefaultAccount.AccountName
        Dim oPosManager As IPositionManager
        For Each oOrder As IOrder In moClient.OpenOrderCollection.OrdersByUnderlyer(sAccount, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
            colOrders.Add(oOrder)
            If oOrder.OrderBeingReplaced IsNot Nothing Then colParentOrders.Add(oOrder.OrderBeingReplaced)
        Next
        oPosManager = moClient.OpenPositionCollection.Position(sAccount, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        If oPosManager IsNot Nothing Then colPositions.AddRange(oPosManager.Positions)
    End Sub

    ''' <summary>
    ''' Whether trading on a chart that is not time based is approved: a paper broker asks once
    ''' (unless told not to warn again); for a live broker it needs a key, which the user is told
    ''' of, so it is not approved.
    ''' </summary>
    Private Function NTBTradingApproved() As Boolean
        Dim bNoWarning As Boolean
        Dim bPaper As Boolean = moClient IsNot Nothing AndAlso moClient.PaperBased
        Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        Try
            If bPaper AndAlso oIni.LoadData("Brokerage Options", INI_ITEM_NO_NTB_WARNING, False) Then Return True
            Using oWarning As New frmTradeNTBWarning
                oWarning.Initialize(bPaper, moOTUtility.ActiveChartHandle)
                If oWarning.ShowDialog() <> DialogResult.OK OrElse Not bPaper Then Return False
                oWarning.GetValues(bNoWarning)
            End Using
            If bNoWarning Then oIni.SaveData("Brokerage Options", INI_ITEM_NO_NTB_WARNING, True)
            Return True
        Finally
            oIni.Dispose()
        End Try
    End Function

    ''' <summary>A copy of a plan that shares the manager's stops.</summary>
    Private Function CloneTradePlan(ByVal oTradePlan As ITradePlan) As ITradePlan Implements ITradePlanManager.CloneTradePlan
        If oTradePlan Is Nothing Then Return Nothing
        Return oTradePlan.Clone(mcolAllStops, moOTUtility)
    End Function

#End Region

#Region "Restoring plans"

    ''' <summary>A saved plan is worth restoring while its symbol has an open position or open orders in the account.</summary>
    Private Function IsPlanViable(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
        Return moClient.OpenPositionCollection.ContainsPosition(sAccount, sSymbol, sCountry, sExchange, nSymbolType) OrElse _
               moClient.OpenOrderCollection.ContainsOrdersByUnderlyer(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
    End Function

    ''' <summary>
    ''' Brings the restored plans up to what happened while the program was closed: each plan's
    ''' orders take the broker's state of them (filled orders filled, working orders live, orders
    ''' the broker no longer has unsubmitted), and the plan runs once on its chart's last price.
    ''' </summary>
    Private Sub SynchTradePlans()
        Dim nLastRec As Integer
        Dim dLastDate As Date
        Dim dLastPrice As Double

        For Each oPlan As ITradePlan In moActiveCache.CachedPlans
            For Each oStep As ITradeStep In oPlan.Steps
                For Each oCondition As ITradeCondition In oStep.Conditions
                    For Each oOrder As ITradePlanOrder In oCondition.Orders()
                        If Not oOrder.OrderSubmitted OrElse oOrder.OrderFilled Then Continue For
                        Dim oBrokerOrder As IOrder = Nothing
                        If Not String.IsNullOrEmpty(oOrder.OrderToken) Then oBrokerOrder = moClient.OpenOrderCollection.OrderByToken(oOrder.OrderToken)
                        If oBrokerOrder Is Nothing AndAlso Not String.IsNullOrEmpty(oOrder.OrderNumber) AndAlso moClient.HistOrderCollection.ContainsOrder(oOrder.OrderNumber) Then
                            oBrokerOrder = moClient.HistOrderCollection.Order(oOrder.OrderNumber)
                        End If
                        If oBrokerOrder Is Nothing Then
                            oOrder.OrderSubmitted = False
                        ElseIf oBrokerOrder.OrderEvent = IOrder.enuOrderEvent.enuOrderExecuted Then
                            oOrder.OrderEvent = oBrokerOrder.OrderEvent
                            oOrder.OrderFilled = True
                            oOrder.ExecutedPrice = oBrokerOrder.ExecutionPrice
                            oOrder.DateExecuted = oBrokerOrder.ExecutionDate
                        Else
                            oOrder.OrderEvent = oBrokerOrder.OrderEvent
                        End If
                    Next
                Next
            Next
            Dim oDP As CNSDPBase = moDataManager.GetDP(oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType, oPlan.Periodicity, oPlan.Compression)
            If oDP Is Nothing OrElse oDP.NumRec <= 0 Then Continue For
            moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)
            ProcessPlan(oPlan, oDP, dLastPrice, False)
        Next
    End Sub

#End Region

#Region "Running plans"

    ''' <summary>
    ''' A price for a cached plan (a tick, or a bar's close): the plan runs on it when it is started
    ''' and not complete. An order that trades a number of bars runs out here: once that many bars
    ''' have passed since it was placed, it is cancelled.
    ''' </summary>
    Private Sub PreProcessPlan(ByVal oPlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal dPrice As Double, ByVal dTime As Date, ByVal bTick As Boolean)
        Dim sError As String = String.Empty
        If oPlan Is Nothing OrElse Not oPlan.Started OrElse oPlan.Completed Then Exit Sub
        If oDP Is Nothing OrElse oDP.NumRec <= 0 OrElse dPrice <= 0 Then Exit Sub

        For Each oCondition As ITradeCondition In oPlan.Steps(oPlan.CurrentStep).Conditions
            For Each oOrder As ITradePlanOrder In oCondition.Orders()
                If oOrder.TimeLimit > 0 AndAlso oOrder.OrderSubmitted AndAlso Not oOrder.OrderFilled AndAlso Not String.IsNullOrEmpty(oOrder.OrderNumber) Then
                    Dim nPlacedRec As Integer = oDP.FindRecordByDate(oOrder.DateSubmitted)
                    If nPlacedRec >= 0 AndAlso oDP.NumRec - 1 - nPlacedRec >= oOrder.TimeLimit Then moClient.CancelOrder(oOrder.OrderNumber, sError)
                End If
            Next
        Next
        ProcessPlan(oPlan, oDP, dPrice, False)
    End Sub

    ''' <summary>
    ''' Runs a plan at a price. The current step's conditions are tested; a met condition (one with
    ''' no virtual condition is met at once) places its orders, and orders priced from a virtual
    ''' level go out with it. A condition whose orders have all filled (or a met one with none) is
    ''' satisfied: the step's other working orders are cancelled and the plan goes on to the
    ''' condition's next step, which runs at the same price. With no next step the plan completes
    ''' once its position is closed. A plan asked for while another runs is run after it.
    ''' </summary>
    Private Sub ProcessPlan(ByVal oPlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal dPrice As Double, ByVal bFromUI As Boolean)
        If oPlan Is Nothing OrElse oDP Is Nothing OrElse oDP.NumRec <= 0 Then Exit Sub
        SyncLock mcolProcessQueue
            If mbProcessBusy Then
                If Not mcolProcessQueue.Contains(oPlan) Then mcolProcessQueue.Add(oPlan)
                Exit Sub
            End If
            mbProcessBusy = True
        End SyncLock
        Try
            ProcessSteps(oPlan, oDP, dPrice)
            Do
                Dim oNext As ITradePlan
                SyncLock mcolProcessQueue
                    If mcolProcessQueue.Count = 0 Then Exit Do
                    oNext = mcolProcessQueue(0)
                    mcolProcessQueue.RemoveAt(0)
                End SyncLock
                Dim oNextDP As CNSDPBase = If(oNext Is oPlan, oDP, moDataManager.GetDP(oNext.Symbol, oNext.Country, oNext.Exchange, oNext.SymbolType, oNext.Periodicity, oNext.Compression))
                If oNextDP IsNot Nothing AndAlso oNextDP.NumRec > 0 Then
                    ProcessSteps(oNext, oNextDP, If(oNext Is oPlan, dPrice, oNextDP.Close(oNextDP.NumRec - 1)))
                End If
            Loop
        Finally
            SyncLock mcolProcessQueue
                mbProcessBusy = False
            End SyncLock
        End Try
    End Sub

    Private Sub ProcessSteps(ByVal oPlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal dPrice As Double)
        Dim nLastRec As Integer = CTradePlanUtils.GetLastRec(oDP)
        Dim nVisited As Integer
        If nLastRec < 0 Then nLastRec = oDP.NumRec - 1

        Do While Not oPlan.Completed AndAlso oPlan.CurrentStep >= 0 AndAlso oPlan.CurrentStep < oPlan.Steps.Count
            Dim nStep As Integer = oPlan.CurrentStep
            Dim oStep As ITradeStep = oPlan.Steps(nStep)
            Dim oSatisfied As ITradeCondition = Nothing

            If Not oStep.Started Then
                oStep.Started = True
                oStep.StartDate = oDP.Date(nLastRec)
                oPlan.UpdateInDB = True
            End If
            Dim nStepStartRec As Integer = CTradePlanUtils.GetStepStartRec(oStep, oDP)

            For nCondition As Integer = 0 To oStep.Conditions.Count - 1
                Dim oCondition As ITradeCondition = oStep.Conditions(nCondition)
                Dim dLevel As Double
                Dim bMet As Boolean = ConditionMet(oPlan, oDP, oCondition, nStep, nCondition, nStepStartRec, nLastRec, dPrice, dLevel)
                Dim colOrders As List(Of ITradePlanOrder) = oCondition.Orders()

                If bMet OrElse COrderUtils.HasVirtualDependent(oCondition) Then
                    SubmitConditionOrders(oPlan, oDP, oCondition, nLastRec, dPrice, dLevel)
                End If
                If (colOrders.Count = 0 AndAlso bMet) OrElse (colOrders.Count > 0 AndAlso colOrders.TrueForAll(Function(o) o.OrderFilled)) Then
                    oCondition.Satisfied = True
                    oCondition.DateSatisfied = oDP.Date(nLastRec)
                    oSatisfied = oCondition
                    Exit For
                End If
            Next
            If oSatisfied Is Nothing Then Exit Do

            ' One condition of a step is taken: the orders the others have working are cancelled.
            CancelStepOrders(oStep, oSatisfied)
            Dim nNext As Integer = oSatisfied.NextStep
            If nNext > 0 AndAlso nNext < oPlan.Steps.Count AndAlso nNext <> nStep Then
                oPlan.CurrentStep = nNext
                UpdateTradePlan(moClient.Name, oPlan)
                nVisited += 1
                If nVisited > oPlan.Steps.Count Then Exit Do
            Else
                If Not HasOpenPosition(oPlan) Then
                    CompleteTradePlan(oPlan, Nothing, oDP.Date(nLastRec))
                Else
                    UpdateTradePlan(moClient.Name, oPlan)
                End If
                Exit Do
            End If
        Loop
        If oPlan.UpdateInDB Then UpdateTradePlan(moClient.Name, oPlan)
    End Sub

    ''' <summary>
    ''' Whether a condition is met at the price: one with no virtual condition always is; a stop is
    ''' tested on the price from the step's start, at the plan's latest entry level (dLevel gets
    ''' the stop's level); a script is tested on the bars from the step's start.
    ''' </summary>
    Private Function ConditionMet(ByVal oPlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal oCondition As ITradeCondition, ByVal nStep As Integer, ByVal nCondition As Integer, _
                                  ByVal nStepStartRec As Integer, ByVal nLastRec As Integer, ByVal dPrice As Double, ByRef dLevel As Double) As Boolean
        Dim nExitRec As Integer = nLastRec
        Dim dNextLevel As Double
        Dim fThreshold As Single
        Dim bActive As Boolean
        Dim nActiveBar As Integer

        If oCondition.Satisfied Then Return True
        If oCondition.ConditionType = ITradeCondition.enuConditionType.enuOrder OrElse oCondition.ConditionType = ITradeCondition.enuConditionType.enuUndefined Then Return True
        Select Case oCondition.VirtualType
            Case ITradeCondition.enuVirtualType.enuNone
                Return True
            Case ITradeCondition.enuVirtualType.enuStop
                If oCondition.Stop Is Nothing Then Return False
                Dim nLeg As Integer = oPlan.UnderlyerLegID
                Dim dEntry As Double = oPlan.GetRecentOrderLevel(nLeg, oDP, nLastRec)
                Dim aoPositions() As CPositionInfo = CTradePlanUtils.GetPositionInfo(oPlan, oDP).ToArray()
                Dim bMet As Boolean = oCondition.TestTickStop(oDP, moOTUtility.IndicatorLib, oPlan.LongSide, nStepStartRec, dEntry, dPrice, Nothing, Nothing, aoPositions, _
                                                             nExitRec, dLevel, dNextLevel, fThreshold, bActive, nActiveBar)
                Return bMet
            Case ITradeCondition.enuVirtualType.enuVBA
                Return oCondition.TestVBA(oDP, moOTUtility.IndicatorLib, moOTUtility.Mode, nStep, nCondition, nStepStartRec, Nothing, Nothing, nExitRec)
        End Select
        Return False
    End Function

    ''' <summary>Places the condition's orders that are not placed yet.</summary>
    Private Sub SubmitConditionOrders(ByVal oPlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal oCondition As ITradeCondition, ByVal nLastRec As Integer, ByVal dPrice As Double, ByVal dLevel As Double)
        For Each oOrder As ITradePlanOrder In oCondition.OrdersCopyOpeningFirst()
            If oOrder.OrderSubmitted OrElse oOrder.OrderFilled Then Continue For
            If oOrder.TriggerAtTime AndAlso oOrder.TriggerTime > oDP.Date(nLastRec) Then Continue For
            SubmitPlanOrder(oPlan, oDP, oOrder, nLastRec, dPrice, dLevel)
        Next
    End Sub

    ''' <summary>
    ''' Sends a plan order to the broker client: its quantity (its own, or its percent of the
    ''' plan's), its stop and limit prices from its offsets (from the leg's latest fill, the bar, or
    ''' the virtual level dLevel), and a token that the broker's events for the order come back
    ''' with. A refused order is marked in error and stays unsubmitted.
    ''' </summary>
    Private Function SubmitPlanOrder(ByVal oPlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal oOrder As ITradePlanOrder, ByVal nLastRec As Integer, ByVal dPrice As Double, ByVal dLevel As Double) As Boolean
        Dim oDetails As New CTypePlaceOrderDetails
        Dim sToken As String = Guid.NewGuid().ToString("N")
        Dim dBase As Double = oPlan.GetRecentOrderLevel(oOrder.LegID, oDP, nLastRec)
        Dim oOption As IOption = oOrder.GetOptionContract(oDP, nLastRec)

        With oDetails
            .sAccountName = oPlan.AccountName
            .sSymbol = If(oOption Is Nothing, oPlan.Symbol, oOption.Symbol)
            .sCountry = oPlan.Country
            .sExchange = oPlan.Exchange
            .nSymbolType = If(oOption Is Nothing, oPlan.SymbolType, enuSymbolType.enuSymbolTypeOption)
            .nOrderClass = oOrder.OrderClass
            .oOptionContract = oOption
            .nOrderAction = oOrder.OrderAction
            .nOrderType = If(oOrder.OrderType = IOrder.enuOrderType.enuNoOrder, IOrder.enuOrderType.enuMarket, oOrder.OrderType)
            .nOrderTIF = oOrder.OrderTIF
            .sOrderRoute = oOrder.OrderRoute
            .fQuantity = PlanOrderQuantity(oPlan, oOrder)
            If COrderUtils.IsStopOrder(.nOrderType) Then
                .dStopPrice = COrderUtils.GetPriceFromOffset(oDP, nLastRec, oOrder.ATRPeriods, oOrder.StopOffset, oOrder.StopOffsetDirection, oOrder.StopOffsetUnit, _
                                                             If(oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.enuOffsetVirtualLevel, dLevel, If(dBase > 0, dBase, dPrice)), True)
            End If
            If COrderUtils.IsLimitOrder(.nOrderType) Then
                .dLimitPrice = COrderUtils.GetPriceFromOffset(oDP, nLastRec, oOrder.ATRPeriods, oOrder.LimitOffset, oOrder.LimitOffsetDirection, oOrder.LimitOffsetUnit, _
                                                              If(oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.enuOffsetVirtualLevel, dLevel, If(dBase > 0, dBase, dPrice)), True)
            End If
        End With
        If oDetails.fQuantity <= 0 Then Return False

        oOrder.OrderToken = sToken
        oOrder.OrderSubmitted = True
        oOrder.OrderError = False
        oOrder.DateSubmitted = oDP.Date(nLastRec)
        oOrder.SubmittedPrice = If(oDetails.dLimitPrice > 0, oDetails.dLimitPrice, If(oDetails.dStopPrice > 0, oDetails.dStopPrice, dPrice))
        oOrder.SubmittedStopPrice = oDetails.dStopPrice
        If Not moClient.PlaceOrder(oDetails, sToken) Then
            oOrder.OrderSubmitted = False
            oOrder.OrderError = True
            CLogUtils.LogIt(String.Format("{0}, {1}: Trade Plan order was refused by the broker.", oPlan.Symbol, oPlan.Exchange), CLogUtils.enuLogFrequency.enuDetailed)
            Return False
        End If
        If Not String.IsNullOrEmpty(sToken) Then oOrder.OrderToken = sToken
        oPlan.UpdateInDB = True
        Return True
    End Function

    ''' <summary>
    ''' An order's quantity: its own, or its percent of the plan's quantity. An order that closes
    ''' (sell, cover) takes no more than the position the plan holds in its leg.
    ''' </summary>
    Private Function PlanOrderQuantity(ByVal oPlan As ITradePlan, ByVal oOrder As ITradePlanOrder) As Single
        Dim fQuantity As Single = If(oOrder.Quantity > 0, oOrder.Quantity, Math.Abs(oPlan.InitialQuantity) * oOrder.QuantityPercent / 100)
        If oOrder.OrderAction = IOrder.enuOrderAction.enuSell OrElse oOrder.OrderAction = IOrder.enuOrderAction.enuCover Then
            Dim fHeld As Single = Math.Abs(oPlan.GetExpectedLegQuantity(oOrder.LegID, oPlan.CurrentStep))
            If fHeld > 0 Then fQuantity = Math.Min(fQuantity, fHeld)
        End If
        Return CSng(Math.Floor(fQuantity))
    End Function

    ''' <summary>Cancels the working orders of a step's conditions other than the one taken.</summary>
    Private Sub CancelStepOrders(ByVal oStep As ITradeStep, ByVal oTaken As ITradeCondition)
        Dim sError As String = String.Empty
        For Each oCondition As ITradeCondition In oStep.Conditions.ToList()
            If oCondition Is oTaken Then Continue For
            For Each oOrder As ITradePlanOrder In oCondition.OrdersCopy()
                If oOrder.OrderSubmitted AndAlso Not oOrder.OrderFilled AndAlso Not String.IsNullOrEmpty(oOrder.OrderNumber) Then
                    moClient.CancelOrder(oOrder.OrderNumber, sError)
                End If
            Next
        Next
    End Sub

    Private Function HasOpenPosition(ByVal oPlan As ITradePlan) As Boolean
        Dim oPosition As IPositionManager
        If Not moClient.OpenPositionCollection.ContainsPosition(oPlan.AccountName, oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType) Then Return False
        oPosition = moClient.OpenPositionCollection.Position(oPlan.AccountName, oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType)
        Return oPosition IsNot Nothing AndAlso (oPosition.NumActive > 0 OrElse oPosition.NumPending > 0)
    End Function

#End Region

#Region "Queries"

    ''' <summary>
    ''' The account's cached plan for the symbol (started or not); bIsFulcrum tells whether a
    ''' fulcrum is working on the symbol, which counts as a plan in the making.
    ''' </summary>
    Private Function GetActiveTradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                        ByRef bIsFulcrum As Boolean, ByRef bIsFulcrumOrderSet As Boolean, ByRef nFulcrumID As Integer, ByRef nOrder As Integer) As ITradePlan
        bIsFulcrum = moFulcrumManager IsNot Nothing AndAlso moFulcrumManager.ActiveFulcrumExists(sSymbol, sCountry, sExchange, nSymbolType)
        bIsFulcrumOrderSet = False
        If moActiveCache Is Nothing Then Return Nothing
        Return moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
    End Function

    Private Function GetActiveTradePlan(ByVal sAccount As String, ByVal oDP As CNSDPBase, ByRef bIsFulcrum As Boolean, ByRef bIsFulcrumOrderSet As Boolean, _
                                        ByRef nFulcrumID As Integer, ByRef nOrder As Integer) As ITradePlan
        Return GetActiveTradePlan(sAccount, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, bIsFulcrum, bIsFulcrumOrderSet, nFulcrumID, nOrder)
    End Function

    ''' <summary>The positions the plan holds, with their option details, for the chart's curves.</summary>
    Private Function GetPositionInfo(ByVal oTradePlan As ITradePlan, ByVal oDP As CNSDPBase) As List(Of CPositionInfo) Implements ITradePlanManager.GetPositionInfo
        Return CTradePlanUtils.GetPositionInfo(oTradePlan, oDP)
    End Function

    ''' <summary>
    ''' What the chart draws for the symbol of the series: the default account's plan (its steps'
    ''' start bars, the current step's orders with their prices and virtual conditions with their
    ''' levels, the entry level and positions) and the symbol's fulcrums. fLevel is the price the
    ''' chart is pointing at.
    ''' </summary>
    Private Function TradePlanState(ByVal oDP As CNSDPBase, ByVal fLevel As Single) As ITradePlan.TypeTradePlanState Implements ITradePlanManager.TradePlanState
        Dim tState As ITradePlan.TypeTradePlanState
        Dim oPlan As ITradePlan
        Dim nLastRec As Integer

        tState.fUnderlyerLevel = fLevel
        If moClient Is Nothing OrElse moClient.DefaultAccount Is Nothing OrElse oDP Is Nothing OrElse oDP.NumRec <= 0 Then Return tState
        nLastRec = oDP.NumRec - 1
        tState.sAccountName = moClient.DefaultAccount.AccountName
        tState.tSymbolInfo.sSymbol = oDP.Symbol
        tState.tSymbolInfo.sCountry = oDP.Country
        tState.tSymbolInfo.sExchange = oDP.Exchange
        tState.tSymbolInfo.nSymbolType = oDP.SymbolType
        tState.nPeriodicity = oDP.Periodicity
        tState.nCompression = oDP.Compression
        tState.bInPosition = moClient.OpenPositionCollection.ContainsPosition(tState.sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        tState.bPosition = tState.bInPosition
        tState.bEditMode = moTradeManager IsNot Nothing AndAlso Not moTradeManager.PlanSubmitted AndAlso moTradeManager.SymbolMatch(oDP)

        oPlan = moActiveCache.GetPlan(tState.sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        If oPlan IsNot Nothing Then
            tState.bActive = oPlan.Started AndAlso Not oPlan.Completed
            tState.bCompleted = oPlan.Completed
            tState.bPending = Not oPlan.Started
            tState.bLong = oPlan.LongSide
            tState.sTPExchange = oPlan.TPExchange
            tState.nCurrentStep = oPlan.CurrentStep
            tState.nNumSteps = oPlan.Steps.Count
            tState.bOptionsOnly = oPlan.HasOptionOrders AndAlso oPlan.UnderlyerLegID < 0
            tState.fEntryLevel = CSng(oPlan.GetRecentOrderLevel(oPlan.UnderlyerLegID, oDP, nLastRec))
            ' The position's marker stands at the underlyer's entry.
            tState.fUnderlyerLevel = tState.fEntryLevel
            ReDim tState.anStepRecs(oPlan.Steps.Count - 1)
            For nStep As Integer = 0 To oPlan.Steps.Count - 1
                tState.anStepRecs(nStep) = If(oPlan.Steps(nStep).Started, CTradePlanUtils.GetStepStartRec(oPlan.Steps(nStep), oDP), -1)
            Next
            If oPlan.CurrentStep >= 0 AndAlso oPlan.CurrentStep < oPlan.Steps.Count Then
                Dim oStep As ITradeStep = oPlan.Steps(oPlan.CurrentStep)
                For nCondition As Integer = 0 To oStep.Conditions.Count - 1
                    Dim oCondition As ITradeCondition = oStep.Conditions(nCondition)
                    Dim colOrders As List(Of ITradePlanOrder) = oCondition.Orders()
                    For nOrder As Integer = 0 To colOrders.Count - 1
                        Dim tOrder As ITradePlan.TypeTradePlanStateOrder
                        Dim oOrder As ITradePlanOrder = colOrders(nOrder)
                        Dim dBase As Double = oPlan.GetRecentOrderLevel(oOrder.LegID, oDP, nLastRec)
                        tOrder.nStepIndex = oPlan.CurrentStep
                        tOrder.nConditionIndex = nCondition
                        tOrder.nOrderIndex = nOrder
                        tOrder.nOrderType = oOrder.OrderType
                        tOrder.sAbbreviation = oOrder.OrderSummary(oPlan.Started, oPlan.InitialQuantity, oDP, nLastRec, True)
                        tOrder.bEntry = oPlan.CurrentStep = 0
                        tOrder.bPriceBased = COrderUtils.IsStopOrder(oOrder.OrderType) OrElse COrderUtils.IsLimitOrder(oOrder.OrderType)
                        tOrder.bSubmitted = oOrder.OrderSubmitted
                        tOrder.bFilled = oOrder.OrderFilled
                        If COrderUtils.IsStopOrder(oOrder.OrderType) Then
                            tOrder.fStopLevel = CSng(If(oOrder.OrderSubmitted AndAlso oOrder.SubmittedStopPrice > 0, oOrder.SubmittedStopPrice, _
                                COrderUtils.GetPriceFromOffset(oDP, nLastRec, oOrder.ATRPeriods, oOrder.StopOffset, oOrder.StopOffsetDirection, oOrder.StopOffsetUnit, dBase, True)))
                        End If
                        If COrderUtils.IsLimitOrder(oOrder.OrderType) Then
                            tOrder.fLimitLevel = CSng(If(oOrder.OrderSubmitted AndAlso oOrder.SubmittedPrice > 0, oOrder.SubmittedPrice, _
                                COrderUtils.GetPriceFromOffset(oDP, nLastRec, oOrder.ATRPeriods, oOrder.LimitOffset, oOrder.LimitOffsetDirection, oOrder.LimitOffsetUnit, dBase, True)))
                        End If
                        ReDim Preserve tState.atOrders(tState.nNumOrders)
                        tState.atOrders(tState.nNumOrders) = tOrder
                        tState.nNumOrders += 1
                    Next
                    If oCondition.VirtualType <> ITradeCondition.enuVirtualType.enuNone AndAlso oCondition.ConditionType <> ITradeCondition.enuConditionType.enuOrder Then
                        Dim tVirtual As ITradePlan.TypeTradePlanStateVirtual
                        Dim dLevel As Double
                        tVirtual.nStepIndex = oPlan.CurrentStep
                        tVirtual.nConditionIndex = nCondition
                        tVirtual.sAbbreviation = oCondition.ConditionSummary()
                        tVirtual.bSaved = oCondition.Saved
                        tVirtual.bHasOrderTie = COrderUtils.HasVirtualDependent(oCondition)
                        If oCondition.Stop IsNot Nothing Then
                            tVirtual.bPriceBased = oCondition.Stop.PriceBased
                            tVirtual.bLossType = oCondition.Stop.StopLossType
                            dLevel = CTradePlanUtils.GetConditionLevel(oCondition, CTradePlanUtils.GetPositionInfo(oPlan, oDP).ToArray(), oDP, moOTUtility.IndicatorLib, _
                                                                       oPlan.LongSide, CTradePlanUtils.GetStepStartRec(oStep, oDP), nLastRec, tState.fEntryLevel)
                            tVirtual.fCurrentLevel = CSng(dLevel)
                            tVirtual.bActive = dLevel > 0
                        End If
                        ReDim Preserve tState.atVirtuals(tState.nNumVirtuals)
                        tState.atVirtuals(tState.nNumVirtuals) = tVirtual
                        tState.nNumVirtuals += 1
                    End If
                Next
            End If
            If oPlan.HasOptionOrders Then tState.colPositions = CTradePlanUtils.GetPositionInfo(oPlan, oDP)
            tState.fCurveCommissions = mfCurveCommissions
        End If
        If moFulcrumManager IsNot Nothing Then moFulcrumManager.FulcrumState(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, tState)
        Return tState
    End Function

#End Region

#Region "Closing plans"

    ''' <summary>Cancels the plan's working orders and closes its position.</summary>
    Private Function CloseAllPlanPositions(ByVal oTradePlan As ITradePlan, ByRef sError As String) As Boolean
        With oTradePlan
            If Not moClient.CancelOrdersByUnderlyer(.AccountName, .Symbol, .Country, .Exchange, .SymbolType, sError) Then Return False
            If Not moClient.OpenPositionCollection.ContainsPosition(.AccountName, .Symbol, .Country, .Exchange, .SymbolType) Then Return True
            Return moClient.CloseEntirePosition(.AccountName, .Symbol, .Country, .Exchange, .SymbolType, True, sError)
        End With
    End Function

    ''' <summary>Cancels the account's orders in the symbol and closes its position there.</summary>
    Private Function CloseSymbolPositions(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
                                          ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean
        If Not moClient.OpenPositionCollection.ContainsPosition(sAccount, sSymbol, sCountry, sExchange, nSymbolType) Then
            Return moClient.CancelOrdersByUnderlyer(sAccount, sSymbol, sCountry, sExchange, nSymbolType, sError)
        End If
        Return moClient.CloseEntirePosition(sAccount, sSymbol, sCountry, sExchange, nSymbolType, True, sError)
    End Function

#End Region

#Region "Moving orders and stops from the chart"

    Private Function PlanOrderAt(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByRef oPlan As ITradePlan) As ITradePlanOrder
        oPlan = moActiveCache.GetPlan(moClient.DefaultAccount.AccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        If oPlan Is Nothing OrElse nStep < 0 OrElse nStep >= oPlan.Steps.Count Then Return Nothing
        If nCondition < 0 OrElse nCondition >= oPlan.Steps(nStep).Conditions.Count Then Return Nothing
        Dim colOrders As List(Of ITradePlanOrder) = oPlan.Steps(nStep).Conditions(nCondition).Orders()
        If nOrder < 0 OrElse nOrder >= colOrders.Count Then Return Nothing
        Return colOrders(nOrder)
    End Function

    ''' <summary>
    ''' Moves a plan order's price to fLevel while it is dragged (its stop, or its limit): the
    ''' order takes the level as a specific price and is marked adjusting; the old offset is kept
    ''' to go back to.
    ''' </summary>
    Private Sub AdjustOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal fLevel As Single, ByVal bThreshold As Boolean) Implements ITradePlanManager.AdjustOrder
        Dim oPlan As ITradePlan = Nothing
        Dim oOrder As ITradePlanOrder = PlanOrderAt(oDP, nStep, nCondition, nOrder, oPlan)
        If oOrder Is Nothing OrElse oOrder.OrderFilled Then Exit Sub
        Dim dLevel As Double = COrderUtils.RoundPrice(fLevel, oDP.TickSize)
        If Not oOrder.Adjusting Then
            oOrder.AdjustedOffset = If(COrderUtils.IsStopOrder(oOrder.OrderType), oOrder.StopOffset, oOrder.LimitOffset)
            oOrder.Adjusting = True
        End If
        If COrderUtils.IsStopOrder(oOrder.OrderType) Then
            oOrder.StopOffset = dLevel
            oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE
        ElseIf COrderUtils.IsLimitOrder(oOrder.OrderType) Then
            oOrder.LimitOffset = dLevel
            oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE
        End If
        moOTUtility.RefreshChart(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
    End Sub

    ''' <summary>
    ''' Puts a plan order at fLevel for good: a working order is replaced at the broker at the new
    ''' price (on failure it goes back to its old price and sError tells why); an unplaced one
    ''' keeps the new price for when it is placed. The plan is saved.
    ''' </summary>
    Private Function ReplaceOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal fLevel As Single, _
                                  ByVal bThreshold As Boolean, ByRef sError As String) As Boolean Implements ITradePlanManager.ReplaceOrder
        Dim oPlan As ITradePlan = Nothing
        Dim oOrder As ITradePlanOrder = PlanOrderAt(oDP, nStep, nCondition, nOrder, oPlan)
        If oOrder Is Nothing Then
            sError = TL("The order is no longer part of the trade plan.")
            Return False
        End If
        If oOrder.OrderFilled Then
            sError = TL("The order has already filled.")
            Return False
        End If
        AdjustOrder(oDP, nStep, nCondition, nOrder, fLevel, bThreshold)
        If oOrder.OrderSubmitted AndAlso Not String.IsNullOrEmpty(oOrder.OrderNumber) Then
            Dim oDetails As New CTypePlaceOrderDetails
            With oDetails
                .sAccountName = oPlan.AccountName
                .sSymbol = oPlan.Symbol
                .sCountry = oPlan.Country
                .sExchange = oPlan.Exchange
                .nSymbolType = oPlan.SymbolType
                .nOrderClass = oOrder.OrderClass
                .nOrderAction = oOrder.OrderAction
                .nOrderType = oOrder.OrderType
                .nOrderTIF = oOrder.OrderTIF
                .sOrderRoute = oOrder.OrderRoute
                .fQuantity = PlanOrderQuantity(oPlan, oOrder)
                If COrderUtils.IsStopOrder(oOrder.OrderType) Then .dStopPrice = oOrder.StopOffset
                If COrderUtils.IsLimitOrder(oOrder.OrderType) Then .dLimitPrice = oOrder.LimitOffset
            End With
            If Not moClient.ReplaceOrder(oOrder.OrderNumber, oDetails, sError) Then
                RevertAdjustedLevels(oOrder, COrderUtils.IsStopOrder(oOrder.OrderType))
                oOrder.Adjusting = False
                Return False
            End If
            oOrder.SubmittedPrice = If(oDetails.dLimitPrice > 0, oDetails.dLimitPrice, oDetails.dStopPrice)
            oOrder.SubmittedStopPrice = oDetails.dStopPrice
        End If
        oOrder.Adjusting = False
        oOrder.AdjustedOffset = 0
        UpdateTradePlan(moClient.Name, oPlan)
        Return True
    End Function

    ''' <summary>
    ''' Moves a stop condition's level while it is dragged from fInitialLevel to fNewLevel: the
    ''' stop's distance (in its unit) changes by the move, measured from the entry level.
    ''' </summary>
    Private Sub AdjustStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, _
                           ByVal fEntryLevel As Single, ByVal fInitialLevel As Single, ByVal fNewLevel As Single) Implements ITradePlanManager.AdjustStop
        Dim oPlan As ITradePlan = moActiveCache.GetPlan(moClient.DefaultAccount.AccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        If oPlan Is Nothing OrElse nStep < 0 OrElse nStep >= oPlan.Steps.Count OrElse nCondition < 0 OrElse nCondition >= oPlan.Steps(nStep).Conditions.Count Then Exit Sub
        Dim oCondition As ITradeCondition = oPlan.Steps(nStep).Conditions(nCondition)
        If oCondition.Stop Is Nothing OrElse fEntryLevel <= 0 Then Exit Sub
        Dim fDistance As Single = Math.Abs(fEntryLevel - fNewLevel)
        If Not oCondition.Adjusting Then
            oCondition.PriorModifiedEntry = oCondition.ModifiedEntry
            oCondition.PriorDateModified = oCondition.DateModified
            oCondition.AdjustedOffset = oCondition.Stop.ParameterValue(0)
            oCondition.Adjusting = True
        End If
        Select Case oCondition.Stop.Unit
            Case enuPriceUnit.enuPriceUnitPercent
                oCondition.Stop.ParameterValue(0) = fDistance / fEntryLevel * 100
            Case enuPriceUnit.enuPriceUnitATR
                Dim fATR As Single = oDP.ATR(oDP.NumRec - 1)
                If fATR > 0 Then oCondition.Stop.ParameterValue(0) = fDistance / fATR
            Case Else
                oCondition.Stop.ParameterValue(0) = fDistance
        End Select
        oCondition.RefreshStopInfo()
        moOTUtility.RefreshChart(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
    End Sub

    ''' <summary>
    ''' Puts a stop condition at fNewLevel for good (AdjustStop), replaces the broker orders that
    ''' take their price from it at the new level, and saves the plan.
    ''' </summary>
    Private Function ReplaceStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, _
                                 ByVal fEntryLevel As Single, ByVal fInitialLevel As Single, ByVal fNewLevel As Single, ByRef sError As String) As Boolean Implements ITradePlanManager.ReplaceStop
        Dim oPlan As ITradePlan = moActiveCache.GetPlan(moClient.DefaultAccount.AccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        If oPlan Is Nothing OrElse nStep < 0 OrElse nStep >= oPlan.Steps.Count OrElse nCondition < 0 OrElse nCondition >= oPlan.Steps(nStep).Conditions.Count Then
            sError = TL("The stop is no longer part of the trade plan.")
            Return False
        End If
        Dim oCondition As ITradeCondition = oPlan.Steps(nStep).Conditions(nCondition)
        AdjustStop(oDP, nStep, nCondition, bThreshold, fEntryLevel, fInitialLevel, fNewLevel)
        oCondition.ModifiedEntry = fEntryLevel
        oCondition.DateModified = oDP.Date(oDP.NumRec - 1)
        Dim colOrders As List(Of ITradePlanOrder) = oCondition.Orders()
        For nOrder As Integer = 0 To colOrders.Count - 1
            If colOrders(nOrder).OrderSubmitted AndAlso Not colOrders(nOrder).OrderFilled AndAlso _
               (colOrders(nOrder).StopOffsetUnit = IOrder.enuOffsetUnit.enuOffsetVirtualLevel OrElse colOrders(nOrder).LimitOffsetUnit = IOrder.enuOffsetUnit.enuOffsetVirtualLevel) Then
                If Not ReplaceOrder(oDP, nStep, nCondition, nOrder, fNewLevel, bThreshold, sError) Then Return False
            End If
        Next
        oCondition.Adjusting = False
        UpdateTradePlan(moClient.Name, oPlan)
        Return True
    End Function

    ''' <summary>Cancels a plan order: a working one at the broker (whose cancel event takes it out of the plan), an unplaced one at once.</summary>
    Private Sub CancelOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer) Implements ITradePlanManager.CancelOrder
        Dim oPlan As ITradePlan = Nothing
        Dim sError As String = String.Empty
        Dim oOrder As ITradePlanOrder = PlanOrderAt(oDP, nStep, nCondition, nOrder, oPlan)
        If oOrder Is Nothing OrElse oOrder.OrderFilled Then Exit Sub
        If oOrder.OrderSubmitted AndAlso Not String.IsNullOrEmpty(oOrder.OrderNumber) Then
            If Not moClient.CancelOrder(oOrder.OrderNumber, sError) Then
                MsgBox(TL("The order could not be cancelled: %1", sError), MsgBoxStyle.Information, TL("Cancel Order"))
            End If
        Else
            oPlan.Steps(nStep).Conditions(nCondition).Orders().Remove(oOrder)
            oPlan.IdentifyLegs()
            UpdateTradePlan(moClient.Name, oPlan)
        End If
        moOTUtility.RefreshChart(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
    End Sub

    ''' <summary>Takes a stop condition out of the plan, cancelling the broker orders it has working.</summary>
    Private Sub RemoveStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer) Implements ITradePlanManager.RemoveStop
        Dim sError As String = String.Empty
        Dim oPlan As ITradePlan = moActiveCache.GetPlan(moClient.DefaultAccount.AccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        If oPlan Is Nothing OrElse nStep < 0 OrElse nStep >= oPlan.Steps.Count OrElse nCondition < 0 OrElse nCondition >= oPlan.Steps(nStep).Conditions.Count Then Exit Sub
        Dim oCondition As ITradeCondition = oPlan.Steps(nStep).Conditions(nCondition)
        For Each oOrder As ITradePlanOrder In oCondition.OrdersCopy()
            If oOrder.OrderSubmitted AndAlso Not oOrder.OrderFilled AndAlso Not String.IsNullOrEmpty(oOrder.OrderNumber) Then moClient.CancelOrder(oOrder.OrderNumber, sError)
        Next
        oPlan.Steps(nStep).Conditions.Remove(oCondition)
        oPlan.IdentifyLegs()
        UpdateTradePlan(moClient.Name, oPlan)
        moOTUtility.RefreshChart(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
    End Sub

    ''' <summary>Shows a stop condition's name, current and next level and threshold.</summary>
    Private Sub ShowStopDetails(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer) Implements ITradePlanManager.ShowStopDetails
        Dim oPlan As ITradePlan = moActiveCache.GetPlan(moClient.DefaultAccount.AccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
        If oPlan Is Nothing OrElse nStep < 0 OrElse nStep >= oPlan.Steps.Count OrElse nCondition < 0 OrElse nCondition >= oPlan.Steps(nStep).Conditions.Count Then Exit Sub
        Dim oCondition As ITradeCondition = oPlan.Steps(nStep).Conditions(nCondition)
        Dim nLastRec As Integer = oDP.NumRec - 1
        Dim nExitRec As Integer = nLastRec
        Dim dLevel, dNextLevel As Double
        Dim fThreshold As Single
        Dim bActive As Boolean
        Dim nActiveBar As Integer
        If oCondition.Stop IsNot Nothing Then
            oCondition.TestTickStop(oDP, moOTUtility.IndicatorLib, oPlan.LongSide, CTradePlanUtils.GetStepStartRec(oPlan.Steps(nStep), oDP), _
                                    oPlan.GetRecentOrderLevel(oPlan.UnderlyerLegID, oDP, nLastRec), oDP.Close(nLastRec), Nothing, Nothing, _
                                    CTradePlanUtils.GetPositionInfo(oPlan, oDP).ToArray(), nExitRec, dLevel, dNextLevel, fThreshold, bActive, nActiveBar)
        End If
        Dim oDetails As New frmVirtualStopDetails
        oDetails.ShowStopDetails(oCondition.StopInfo.sName, dLevel, dNextLevel, fThreshold)
    End Sub

#End Region

End Class
