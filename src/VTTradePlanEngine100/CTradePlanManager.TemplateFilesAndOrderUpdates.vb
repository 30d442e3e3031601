Imports DravoNo
Imports EvveRen
Imports VTUtility100
Imports VTBrokerageUI100
Imports System.IO

Partial Public Class CTradePlanManager
    Implements ITradePlanManager
    Implements DravoNo.IOrderEventsNotify
    Implements DravoNo.IPositionEventsNotify
    Implements DravoNo.IOTDataNotify
    Implements DravoNo.IOTDataNotifyTicks
    Implements INSAnalyzeNotify

#Region "Class Local Constants"
    ''' <summary>
    ''' This entry sits under Brokerage Options in the brokerage settings table and is read only for
    ''' paper brokers.
    ''' </summary>
    Private Const INI_ITEM_IGNORE_PAPER_WARNINGS As String = "Ignore Paper Broker Warnings"
#End Region

#Region "Member Data"
#End Region

#Region "Public Methods/Functions - Temporary Tool for Conversion"
    ''' <summary>
    ''' Writes a new template file: a table with one binary column for the serialized template, plus
    ''' a Version table with one row. DAO CreateDatabase fails if the file already exists;
    ''' UpdateTemplate handles existing files.
    ''' </summary>
    Friend Sub SaveNewTemplate(ByVal oTemplate As ITradePlanTemplate)
        Dim oDatabase As dao.Database
        Dim sSQL As String
        Dim oRecordset As dao.Recordset

        ' Create the Template
        oDatabase = goDBEngine.CreateDatabase(CTradePlanUtils.TemplatePath & oTemplate.TemplateName & CTradePlanUtils.TemplateExtension, ";LANGID=0x0409;CP=1252;COUNTRY=0")
        ' IMAGE is a long binary column, so the serialized template is not limited by text field
        ' size.
        sSQL = "CREATE TABLE [" & CTradePlanUtils.TemplateTableName & "] ([TradePlanData] IMAGE)"
        oDatabase.Execute(sSQL)
        sSQL = "CREATE TABLE [Version] ([Number] TEXT(32) NOT NULL)"
        oDatabase.Execute(sSQL)
        sSQL = "INSERT INTO [Version] ([Number]) VALUES('2013 PR2G')"
        oDatabase.Execute(sSQL)

        ' Save the Plan
        sSQL = "Select * From [" & CTradePlanUtils.TemplateTableName & "]"
        ' A dynaset is opened because AddNew and Update need an updatable recordset.
        oRecordset = oDatabase.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenDynaset)
        oRecordset.AddNew()
        TemplateToBinary(oTemplate, CType(oRecordset.Fields("TradePlanData"), dao.Field))
        oRecordset.Update()

        ' Clean up
        oRecordset.Close()
        oDatabase.Close()

        ' This runs only after the file is written and closed, so an exception above leaves the
        ' cache unchanged.
        UpdateTemplateInCache(oTemplate.TemplateName, oTemplate)
    End Sub

    ''' <summary>
    ''' The file must already exist. The first row is overwritten, or one is added when the table is
    ''' empty.
    ''' </summary>
    Friend Sub UpdateTemplate(ByVal oTemplate As ITradePlanTemplate)
        Dim oDatabase As dao.Database
        Dim sSQL As String
        Dim oRecordset As dao.Recordset

        oDatabase = goDBEngine.OpenDatabase(CTradePlanUtils.TemplatePath & oTemplate.TemplateName & CTradePlanUtils.TemplateExtension)
        sSQL = "Select * From [" & CTradePlanUtils.TemplateTableName & "]"
        oRecordset = oDatabase.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenDynaset)

        ' Save the Template
        If Not oRecordset.EOF() Then
            ' Only the first row is edited; any further rows are left as they are.
            oRecordset.Edit()
            TemplateToBinary(oTemplate, CType(oRecordset.Fields("TradePlanData"), dao.Field))
            oRecordset.Update()
        Else
            oRecordset.AddNew()
            TemplateToBinary(oTemplate, CType(oRecordset.Fields("TradePlanData"), dao.Field))
            oRecordset.Update()
        End If

        ' Clean up
        oRecordset.Close()
        oDatabase.Close()

        UpdateTemplateInCache(oTemplate.TemplateName, oTemplate)
    End Sub

    ''' <summary>
    ''' The template is serialized into memory and then appended to the field. The writer is closed
    ''' only afterwards, because closing it also closes the stream being copied.
    ''' </summary>
    Private Sub TemplateToBinary(ByVal oTemplate As ITradePlanTemplate, ByVal oField As dao.Field)
        Dim oStream As MemoryStream
        Dim oWriter As BinaryWriter

        oStream = New MemoryStream
        oWriter = New BinaryWriter(oStream)
        oTemplate.ToBinary(oWriter)

        CDBUtils.AppendBinaryData(oStream, oField)
        oWriter.Close()
    End Sub

    ''' <summary>
    ''' Same order as for templates: append the data first, then close the writer and its stream.
    ''' </summary>
    Private Sub TradePlanToBinary(ByVal oTradePlan As ITradePlan, ByVal oField As dao.Field)
        Dim oStream As MemoryStream
        Dim oWriter As BinaryWriter

        oStream = New MemoryStream
        oWriter = New BinaryWriter(oStream)
        oTradePlan.ToBinary(oWriter)

        CDBUtils.AppendBinaryData(oStream, oField)
        oWriter.Close()
    End Sub

    ''' <summary>
    ''' Template names come from the file names in the template folder. An option-spread or
    ''' pair-trader template is kept only with the matching authorization. Any other target except
    ''' enuAll is dropped; an unauthorized option-spread template falls through to that test and is
    ''' dropped too.
    ''' </summary>
    Private Function LoadTemplates() As List(Of ITradePlanTemplate)
        Dim olTemplates As New List(Of String)
        Dim colTemplates As New List(Of ITradePlanTemplate)
        Dim oTemplate As ITradePlanTemplate
        Dim sTemp As String

        ' Get list of template names as recognized by file names
        sTemp = Dir(CTradePlanUtils.TemplatePath & "*" & CTradePlanUtils.TemplateExtension, FileAttribute.Normal)
        ' Dir() with no arguments continues the previous search and returns an empty string when
        ' done. All names are gathered before any file is opened.
        Do While Len(sTemp) > 0
            olTemplates.Add(Path.GetFileNameWithoutExtension(sTemp))
            sTemp = Dir()
        Loop

        ' Now get the template itself
        For Each sTemplateName As String In olTemplates
            oTemplate = LoadTemplate(sTemplateName)
            ' Missing files, or files whose table has no row, give Nothing and are skipped.
            If oTemplate IsNot Nothing Then
                ' Only get Templates that apply to what we are authorized to do
                If oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.enuOptionSpread AndAlso
                    goSecurity.AuthorizedOptionsModule = True Then
                    ' Authorized for option templates
                ElseIf oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.enuPairTrader AndAlso
                    goSecurity.AuthorizedPairTrader = True Then
                    ' Authorized for pair trader templates
                ElseIf oTemplate.Target <> ITradePlanTemplate.enuTemplateTarget.enuAll Then
                    Continue For
                End If

                colTemplates.Add(oTemplate)
            End If
        Next

        Return colTemplates
    End Function

    ''' <summary>
    ''' Returns Nothing when the file is absent or holds no data row.
    ''' </summary>
    Private Function LoadTemplate(ByVal sTemplateName As String) As ITradePlanTemplate
        Dim oDatabase As dao.Database
        Dim sSQL As String
        Dim oRecordset As dao.Recordset = Nothing
        Dim oReader As BinaryReader = Nothing
        Dim oTemplate As ITradePlanTemplate = Nothing
        Dim oInfo As FileInfo

        ' Does the file even exist?
        oInfo = New FileInfo(CTradePlanUtils.TemplatePath & sTemplateName & CTradePlanUtils.TemplateExtension)
        If oInfo.Exists = False Then
            Return Nothing
        End If

        oDatabase = goDBEngine.OpenDatabase(CTradePlanUtils.TemplatePath & sTemplateName & CTradePlanUtils.TemplateExtension)
        Try

        ' Upgrade the smartTRADE Template DB, as needed.
        ' This code must execute before more recent schema changes can be read.
        UpgradeTemplateDB(oDatabase, moOTUtility, sTemplateName)

        sSQL = "Select [TradePlanData] From [" & CTradePlanUtils.TemplateTableName & "]"
        oRecordset = oDatabase.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenDynaset)
        EnsureTemplate(oRecordset, sTemplateName)
        If Not oRecordset.EOF Then
            oReader = CDBUtils.ReadBinaryData(oRecordset.Fields("TradePlanData"))
        End If

        If oReader IsNot Nothing Then
            oTemplate = New CTradePlanTemplate
            ' A template is read with no symbol, exchange, country or periodicity. The shared stop
            ' list and utility are passed in for the stops it contains.
            oTemplate.FromBinary("", "", "", "", enuSymbolType.enuFundDerivative, enuPeriodicity.NOTSET, 0, "", mcolAllStops, moOTUtility, oReader)
            oReader.Close()

            ' Our base plan is our template
            oTemplate.LongPlan.TradePlanBase = sTemplateName
            oTemplate.ShortPlan.TradePlanBase = sTemplateName

            ' The name always comes from the file name and overrides the stored one; the base plan
            ' names above are set the same way.
            oTemplate.TemplateName = sTemplateName
        End If

        Finally
            ' Clean up
            If oReader IsNot Nothing Then oReader.Close()
            If oRecordset IsNot Nothing Then oRecordset.Close()
            oDatabase.Close()
        End Try

        Return oTemplate
    End Function

    Private Sub UpdateTradePlanFromOrder(ByVal oOrder As IOrder)
        Dim oDP As CNSDPBase
        Dim oOrderStep As ITradeStep = Nothing
        Dim oOrderCondition As ITradeCondition = Nothing
        Dim oTradePlanOrder As ITradePlanOrder = Nothing
        Dim oTradePlan As ITradePlan
        Dim oPM As IPositionManager
        Dim sAccount As String
        Dim sSymbol As String
        Dim sCountry As String
        Dim sExchange As String
        Dim sFormat As String = "{0}, {1}: TradePlanManager update from order event (Country: {2}, SymbolType {3}, Order Event: {4}, Order Type: {5}, Order Action: {6}, Order TIF: {7}, Quantity: {8})."
        Dim eSymbolType As enuSymbolType
        Dim oAlert As frmAlert
        Dim bDismiss As Boolean
        Dim oIni As CIni
        Dim nOrderPrice As Double

        ' Special internal logging for orders that are executed paper broker orders
        If mbDisposing Then
            ' Do Nothing - order update from disposing Order Tracker for some reason
        Else

        ' Every order event is logged before any plan lookup, including events for symbols with no
        ' plan.
        CLogUtils.LogIt(String.Format(sFormat, oOrder.Symbol, oOrder.Exchange, oOrder.Country, oOrder.SymbolType, _
                            COrderUtils.OrderEventToString(oOrder.OrderEvent), COrderUtils.OrderTypeToString(oOrder.OrderType), _
                            COrderUtils.OrderActionToString(oOrder.OrderAction), COrderUtils.OrderTIFToString(oOrder.TimeInForce), _
                            oOrder.Quantity), CLogUtils.enuLogFrequency.enuDetailed)

        ' Do we need to inform the paper broker component about the execution (live paper orders)
        If moClient.PaperBased = False And oOrder.OrderEvent = IOrder.enuOrderEvent.enuExecutedOrder Then
            ' The paper service is told of executions only when the broker is live. Paper
            ' executions are not reported here.
            moOTWeb.SetOrderExecution(Now(), moOTUtility.CustNum, moClient.Broker, oOrder.AccountName)
        End If

        sAccount = oOrder.AccountName
        sSymbol = oOrder.UnderlyerSymbol
        sCountry = oOrder.UnderlyerCountry
        sExchange = oOrder.UnderlyerExchange
        eSymbolType = oOrder.UnderlyerSymbolType

        ' The trade update goes out before the plan lookup, so symbols without a plan still
        ' receive it.
        TransmitTradeUpdate(sAccount, sSymbol, sCountry, sExchange, eSymbolType, Nothing, oOrder, False)

        ' Update the trading data here
        oTradePlan = moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, eSymbolType)

        ' Without an active plan, only the chart is refreshed so that cancelled orders disappear
        ' from it.
        If oTradePlan Is Nothing Then
            ' Do not log "GetPlan" when oTradePlan is nothing...
            moOTUtility.RefreshChart(sSymbol, sCountry, sExchange, eSymbolType) ' Refresh the chart on order events (removes cancelled orders)
            Return
        End If

        ' Match by token first, then by broker order number. If neither matches any order in the
        ' plan, the event is dropped. The ByRef results are set only on a match.
        If FindOrder(oTradePlan, oOrder.Token, True, oOrderStep, oOrderCondition, oTradePlanOrder) = False Then
            If FindOrder(oTradePlan, oOrder.OrderNumber, False, oOrderStep, oOrderCondition, oTradePlanOrder) = False Then
                Return
            End If

        End If

        oDP = moDataManager.GetDP(oTradePlan.Symbol, oTradePlan.Country, oTradePlan.Exchange, oTradePlan.SymbolType, oTradePlan.Periodicity, oTradePlan.Compression)
        ' With no data series, or an empty one, the event is dropped before the order is touched.
        ' It is not queued for later.
        If oDP Is Nothing Then Return
        If oDP.NumRec <= 0 Then Return

        ' Update the data here
        Dim nLastBar As Integer
        Dim dLastDate As Date
        Dim nLastPrice As Double

        moDataManager.GetLastBarInfo(oDP, False, nLastBar, dLastDate, nLastPrice)

        ' Once an order is marked filled, every later event for it is ignored here: no field
        ' update, no log line, no save and no processing. The flag is set only in the executed
        ' branch below.
        If oTradePlanOrder.OrderFilled = False Then
            ' Update the order(event, order number, quantity....)
            oTradePlanOrder.OrderEvent = oOrder.OrderEvent
            oTradePlanOrder.OrderNumber = oOrder.OrderNumber
            oTradePlanOrder.Quantity = oOrder.Quantity ' Fix for Bug 2345 to recalculate the ATE Quantity

            ' Update the Executed\Submitted Properties
            Select Case oTradePlanOrder.OrderEvent
                Case IOrder.enuOrderEvent.enuExecutedOrder, _
                        IOrder.enuOrderEvent.enuTrailedOrder, _
                        IOrder.enuOrderEvent.enuActiveOrder, _
                        IOrder.enuOrderEvent.enuModifiedOrder, _
                        IOrder.enuOrderEvent.enuPartialFillOrder, _
                        IOrder.enuOrderEvent.enuPendingOrder, _
                        IOrder.enuOrderEvent.enuReinstatedOrder, _
                        IOrder.enuOrderEvent.enuSuggestedOrder
                    If oTradePlanOrder.OrderEvent = IOrder.enuOrderEvent.enuExecutedOrder And _
                            oTradePlanOrder.OrderFilled = False Then
                        ' I am using different time/price here then update of symbol with external data source
                        ' I therefore cannot rely on the date and time provided by that data source.
                        If moClient.PaperBased = True Then
                            ' Paper orders take the bar date of execution; live orders take the
                            ' broker's execution time.
                            oTradePlanOrder.DateExecuted = oOrder.BarExecutedDate
                        Else
                            oTradePlanOrder.DateExecuted = oOrder.ExecutionDate
                        End If

                        ' Setting the Executed Price
                        oTradePlanOrder.ExecutedPrice = oOrder.ExecutionPrice
                        ' This is the flag the guard above tests; from here on the order is
                        ' frozen.
                        oTradePlanOrder.OrderFilled = True

                        ' Keep the executed price as the order level
                        nOrderPrice = oTradePlanOrder.ExecutedPrice
                    Else
                        ' take the date submitted as the bar date that placed it
                        ' GetLastBarInfo() will return the time code ??:25 of that bar
                        ' This would have the effect of removing the case where we would generate all next bar alerts
                        ' on the same bar if they are updated close to bar completion.
                        oTradePlanOrder.DateSubmitted = oOrder.BarSubmittedDate

                        UpdateSubmittedPrice(oTradePlanOrder, oOrder)

                        ' Keep the submitted price as the order level
                        nOrderPrice = oTradePlanOrder.SubmittedPrice

                        oTradePlanOrder.OrderSubmitted = True
                        ' Initial Quantity property is used for percent calculation in custom plans
                        ' in addition to the calculation of the override
                        If oTradePlan.CurrentStep = 0 AndAlso oTradePlan.CustomPlan = True Then
                            ' InitialQuantity is kept in shares. Option quantities are in
                            ' contracts, so they are multiplied by the contract unit. Example: 3
                            ' contracts with unit 100 gives 300.
                            If oTradePlanOrder.OrderClass = IOrder.enuOrderClass.enuOptionOrder OrElse
                                oTradePlanOrder.OrderClass = IOrder.enuOrderClass.enuOptionStrategy Then
                                ' customer wants contracts.   Convert to actual shares for this property
                                If oTradePlanOrder.OptionContract IsNot Nothing Then
                                    oTradePlan.InitialQuantity = oTradePlanOrder.Quantity * oTradePlanOrder.OptionContract.Unit
                                Else
                                    ' If there is no contract object, 100 shares per contract is
                                    ' assumed. Example: 3 contracts gives 300.
                                    oTradePlan.InitialQuantity = oTradePlanOrder.Quantity * 100
                                End If
                            Else
                                oTradePlan.InitialQuantity = oTradePlanOrder.Quantity
                            End If
                            ' The first submitted order on step 0 defines the full size, so its
                            ' share is 100 percent.
                            oTradePlanOrder.QuantityPercent = 100
                        End If
                    End If

                    ' Any event in this group ends an adjustment in progress and clears its
                    ' offset.
                    oTradePlanOrder.AdjustedOffset = 0
                    oTradePlanOrder.Adjusting = False

                    ' TTP 3028: Allow Order to be submitted only once
                    If oTradePlanOrder.OrderEvent = IOrder.enuOrderEvent.enuPendingOrder Then
                        ' I am using different time/price here then update of symbol with external data source
                        ' I therefore cannot rely on the date and time provided by that data source.
                        ' take the date submitted as the bar date that placed it
                        ' GetLastBarInfo() will return the time code ??:25 of that bar
                        ' This would have the effect of removing the case where we would generate all next bar alerts
                        ' on the same bar if they are updated close to bar completion.
                        oTradePlanOrder.DateSubmitted = oOrder.BarSubmittedDate
                    End If

                ' A purged order is kept while the plan is still on step 0; it is removed only
                ' once the plan has started stepping.
                Case IOrder.enuOrderEvent.enuPurgedOrder
                    ' Remove from the condition if the trade plan has started execution
                    If oTradePlan.CurrentStep > 0 Then
                        oOrderCondition.Orders.Remove(oTradePlanOrder)

                        ' A condition left with no orders is removed from its step, so FindOrder
                        ' will not visit it again.
                        If (oOrderCondition.Orders.Count <= 0) Then
                            oOrderStep.Conditions.Remove(oOrderCondition)
                        End If
                    End If

                ' An order cancelled while it is being adjusted is kept and marked unsubmitted so
                ' it is sent again. Any other cancel removes it.
                Case IOrder.enuOrderEvent.enuCancelledOrder
                    ' If adjusting..simply reset.
                    ' If not adjusting we remove it.
                    If oTradePlanOrder.Adjusting Then
                        ' We need to resubmit this
                        oTradePlanOrder.OrderSubmitted = False
                        ' The submitted date goes back to the fixed base value used for an order
                        ' not yet submitted.
                        oTradePlanOrder.DateSubmitted = #1/1/1970#
                    Else
                        oOrderCondition.Orders.Remove(oTradePlanOrder)

                        If (oOrderCondition.Orders.Count <= 0) Then
                            oOrderStep.Conditions.Remove(oOrderCondition)
                        End If

                        ' Legs are recounted only after a non-adjusting cancel, so the LegCount
                        ' test below sees the order already removed.
                        oTradePlan.IdentifyLegs()
                    End If
            End Select

            CLogUtils.LogIt(String.Format("{0}, {1}: Trade Plan updated via order event (Trade Plan: {2}, Step: {3}, Order Event: {4}, Order Type: {5}, Order Action: {6}, Order TIF: {7}, Quantity: {8}, Order Level: {9}).", _
            sSymbol, sExchange, oTradePlan.TradePlanBase, oTradePlan.CurrentStep, COrderUtils.OrderEventToString(oOrder.OrderEvent), _
                COrderUtils.OrderTypeToString(oOrder.OrderType), COrderUtils.OrderActionToString(oOrder.OrderAction), COrderUtils.OrderTIFToString(oOrder.TimeInForce), oOrder.Quantity, nOrderPrice), _
                CLogUtils.enuLogFrequency.enuDetailed)
            ' The plan is saved before execution processing or completion below, so the stored
            ' plan already holds the new order state.
            UpdateTradePlan(moClient.Name, oTradePlan)

            ' Now do special trade plan modifications.
            Select Case oTradePlanOrder.OrderEvent
                Case IOrder.enuOrderEvent.enuExecutedOrder
                    ' The leg's option contract is stored before ProcessPlan, so processing sees
                    ' the contract that actually executed.
                    If Not oTradePlanOrder.OptionContract Is Nothing Then
                        ' only looking for an option contract to save in a crush of orders
                        oTradePlan.SetOptionContractForLeg(oTradePlanOrder.OptionContract, oTradePlanOrder.LegID)
                    End If
                    ProcessPlan(oTradePlan, oDP, nLastPrice, False)

                Case IOrder.enuOrderEvent.enuPurgedOrder, IOrder.enuOrderEvent.enuCancelledOrder
                    ' While hunting down the cause of Execution orders creating futures positions (because
                    ' for some odd reason everyone was getting those), we determined that in some orders
                    ' from IB (not yet exculsively the problem with that one type of order), we get multiple
                    ' cancel events from the broker. Apparently the IB system is basically giving us multiple
                    ' cancel events, either because of a timing problem, or some sort of bug in their system
                    ' by the tracer code not cleaning itself up. This leads to other code inside the App to
                    ' try to cancel the previously canceled orders twice, which as far as IB is concerned
                    ' is a serious no-no for them - nowhere does it state this in the API documents, but
                    ' the behavior is to literally wreak havoc on the system. (I guess that is why the orders
                    ' were changed into futures orders)
                    '
                    ' The long term fix is for us to kill the tracer code, which takes a while to clean it all
                    ' up. Because of the load of the developement effort, we are applying a little quick fix
                    ' here to undo some of this damage by making sure that we are killing a trade plan for
                    ' which there are no open positions (on the broker side) AND no orders we are currently
                    ' monitoring are as far as we know 'active' orders.
                    '
                    ' Fixing IB bug Task ID 1884

                    If oTradePlan.LegCount <= 0 Then   ' Caught an actual or suspected order cancel or rejection
                        ' Are we already complete?
                        If Not moClient.OpenPositionCollection.ContainsPosition(sAccount, sSymbol, sCountry, sExchange, eSymbolType) Then
                            ' Assume complete plan instead of increasing step when no existing position for symbol: #2604
                            CompleteTradePlan(oTradePlan, Nothing, dLastDate)
                        Else
                            ' The position exists, so the plan completes only when its manager has
                            ' no active and no pending orders.
                            oPM = moClient.OpenPositionCollection.Position(sAccount, sSymbol, sCountry, sExchange, eSymbolType)
                            If oPM.NumActive <= 0 AndAlso oPM.NumPending <= 0 Then
                                CompleteTradePlan(oTradePlan, Nothing, dLastDate)
                            End If
                        End If
                    End If

                    ' Check to see if we have a comment for the Order.
                    If oTradePlanOrder.OrderEvent = IOrder.enuOrderEvent.enuPurgedOrder Then
                        ' Figure out if we are in Developer Paper Broker mode (global var)
                        ' If we are not the customer wants to know if the broker is rejecting the orders
                        ' If we are in Developer Paper Broker mode there is nothing we can do anyway, so don't alert the user
                        ' as to the "not sufficient funds" reason of the order rejection
                        If (oOrder.Message IsNot Nothing) AndAlso (oOrder.Message.Length > 0) Then
                            ' The order is flagged as failed whenever a purge carries a message,
                            ' even when the alert below is suppressed.
                            oTradePlanOrder.OrderError = True

                            ' The dismiss setting is read only for paper brokers. With a live
                            ' broker bDismiss stays False and the alert always shows.
                            If moClient.PaperBased Then
                                oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                                ' If the entry is missing, the False default keeps alerts on.
                                bDismiss = oIni.LoadData("Brokerage Options", INI_ITEM_IGNORE_PAPER_WARNINGS, False)
                                oIni.Dispose()
                            End If

                            ' Only show this information if the Dismiss variable is not set (we are not in superuser mode)
                            If (oOrder.Message IsNot Nothing) And Not bDismiss Then
                                oAlert = New frmAlert
                                oAlert.ShowAlert(TL("Processing Order Failed!"), TL("Processing Trade Plan Order for '%1' failed with reason: '%2'.", sSymbol, LTrim(oOrder.Message)), 60)
                            End If
                        End If
                    End If
            End Select
        End If

        End If
    End Sub

    Private Sub UpdateTradePlanFromPosition(ByVal oPosition As IPosition, ByVal bRemoved As Boolean)
        Dim sAccount As String
        Dim sSymbol As String
        Dim sCountry As String
        Dim sExchange As String
        Dim eSymbolType As enuSymbolType
        Dim oTradePlan As ITradePlan
        Dim oCondition As ITradeCondition
        Dim oStep As ITradeStep
        Dim oTPOrder As ITradePlanOrder
        Dim oDP As CNSDPBase
        Dim dTime As Date
        Dim dLastPrice As Double
        Dim nLastBar As Integer
        Dim sFormat As String = "{0}, {1}: TradePlanManager update from position event (Country: {2}, SymbolType: {3}, Aggregate Quantity: {4}, Closeable Quantity: {5}, Pending Buy Quantity {6}, Pending Sell Quantity {7})."
        Dim oPM As IPositionManager

        CLogUtils.LogIt(String.Format(sFormat, oPosition.Symbol, oPosition.Exchange, oPosition.Country, oPosition.SymbolType, _
                            oPosition.AggregateQuantity, oPosition.CloseableQuantity, oPosition.PendingBuyQuantity, _
                            oPosition.PendingSellQuantity), CLogUtils.enuLogFrequency.enuDetailed)

        sAccount = oPosition.AccountName
        sSymbol = oPosition.UnderlyerSymbol
        sCountry = oPosition.UnderlyerCountry
        sExchange = oPosition.UnderlyerExchange
        eSymbolType = oPosition.UnderlyerSymbolType

        ' This can be Nothing once the last position for the underlyer is gone; each use below
        ' checks for that first.
        oPM = moClient.OpenPositionCollection.Position(sAccount, sSymbol, sCountry, sExchange, eSymbolType)
        If oPM IsNot Nothing Then
            ' The trade manager gets position updates only while its plan is not yet submitted and
            ' the symbol matches.
            If moTradeManager IsNot Nothing AndAlso moTradeManager.PlanSubmitted = False AndAlso
             moTradeManager.SymbolMatch(sSymbol, sCountry, sExchange, eSymbolType) Then
                ' UPdate the position property to trade manager.
                moTradeManager.UpdatePosition(oPM)
            End If
            If moTradeQuick IsNot Nothing AndAlso moTradeQuick.SymbolMatch(sSymbol, sCountry, sExchange, eSymbolType) Then
                ' UPdate the position property to trade quick
                moTradeQuick.UpdatePosition(oPM)
            End If
        End If
        ' Check the Trade Plan
        oTradePlan = moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, eSymbolType)
        If oTradePlan IsNot Nothing Then
            ' If plan is completed..do whatever...
            Dim bPosCompletion As Boolean
            Dim bCompleted As Boolean

            ' A removal counts as position completion when no position manager is left, or the
            ' manager holds at most one position and that position is the removed symbol. Example:
            ' NumPositions = 1 and ContainsPosition true gives True; NumPositions = 2 gives False.
            bPosCompletion = bRemoved AndAlso ((oPM Is Nothing) OrElse ((oPM IsNot Nothing) AndAlso (oPM.NumPositions <= 1 AndAlso oPM.ContainsPosition(oPosition.Symbol, oPosition.SymbolType) = True)))

            ' TTP 2710: We now allow the manually created LS and TradeQuick positions to cancel the remaining trade
            ' If we are removing the position and there is nothing left, we may need to cancel a plan.

            ' 9/23/09 - removed check for customPlan.  It was causing a plan to not be
            ' removed when closing down a short spread in the options module.
            bCompleted = bPosCompletion OrElse (oPM Is Nothing) OrElse ((oPM.NumActive = 0) AndAlso (oPM.NumPending = 0))
            ' This is also True when nothing is active or pending. OrElse short-circuits, so
            ' NumActive is never read on a missing manager.
            If bCompleted Then
                ' Lets limit this to cases where we have an entry step because we do not want to cancel prematurely exit plans and such because we removed
                ' whatever was left.
                oStep = oTradePlan.Steps(oTradePlan.CurrentStep)
                ' At step 0 the plan completes only if the entry step has submitted an order, so a
                ' plan that never placed an order is not closed by a position event.
                If oTradePlan.CurrentStep = 0 Then
                    bCompleted = oStep.HasSubmittedOrder
                ElseIf oTradePlan.Completed = False And oTradePlan.CurrentStep > 0 Then
                    ' We now need to look to see if we have submitted any orders..
                    For Each oCondition In oStep.Conditions
                        If (oCondition.ConditionType = ITradeCondition.enuConditionType.enuPreCondition) OrElse _
                         (oCondition.ConditionType = ITradeCondition.enuConditionType.enuPositionSize) Then

                            For Each oTPOrder In oCondition.Orders
                                ' A submitted order still active, or any filled order, keeps a
                                ' started plan alive even when the position is gone.
                                If ((oTPOrder.OrderSubmitted = True) AndAlso (oTPOrder.OrderEvent = IOrder.enuOrderEvent.enuActiveOrder)) OrElse (oTPOrder.OrderFilled = True) Then
                                    ' We have things in motion - this case we simply leave it. 
                                    bCompleted = False
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If

            oDP = moDataManager.GetDP(oTradePlan.Symbol, oTradePlan.Country, oTradePlan.Exchange, oTradePlan.SymbolType, oTradePlan.Periodicity, oTradePlan.Compression)
            ' Without data the completion time falls back to the local clock.
            If Not (oDP Is Nothing) AndAlso (oDP.NumRec > 0) Then
                moDataManager.GetLastBarInfo(oDP, False, nLastBar, dTime, dLastPrice)
            Else
                dTime = Now
            End If

            ' We will either complete or reject the plan if we got here.
            ' Do this only when we have a trade plan
            If bCompleted Then
                CompleteTradePlan(oTradePlan, oPosition, dTime)
            Else
                ' update this only when the user has not deliberately removed this position
                ' the user indicated that this plan should not continue execution by deliberately removing here
                ' IT 2184: Link the pending positions to the tradeplans as well.
                If oTradePlan.Started = False Then
                    ' On first start the plan takes the position's account, and the save happens
                    ' only this once.
                    oTradePlan.AccountName = oPosition.AccountName
                    ' Set the Started flag
                    oTradePlan.Started = True
                    ' Always save the Trade Plan now that we found our position.
                    UpdateTradePlan(moClient.Name, oTradePlan)
                End If
            End If

            ' Update for trade now if we are not completing the trade
            With oTradePlan
                TransmitTradeUpdate(.AccountName, .Symbol, .Country, .Exchange, .SymbolType, oPosition, Nothing, False)
            End With
        Else
            ' When there is nothing to update just transmit the trade update
            With oPosition
                ' Ensures that we remove OT grid line
                TransmitTradeUpdate(.AccountName, .Symbol, .Country, .Exchange, .SymbolType, oPosition, Nothing, False)
            End With
        End If

        ' Refreshes Graphs after every cancelled order.
        moOTUtility.RefreshChart(sSymbol, sCountry, sExchange, eSymbolType) ' Removes a cancelled order from the chart.

        ' TTP 2759: Send the Trade ID to OT when there is no position and no orders left (to avoid reconnect problem)
        If oPM Is Nothing OrElse (oPM.NumActive <= 0 AndAlso oPM.NumPending <= 0) Then
            With oPosition
                ' Trade IDs are cleared only for closed positions with a positive exit price, and
                ' only when nothing is active or pending.
                If .ExitPrice > 0 Then
                    ' Ensures that we clear out trade IDs on closed positions
                    DeleteTradeID(.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Only precondition and position-size conditions are searched, across all steps. The first
    ''' case-insensitive match wins.
    ''' </summary>
    Private Function FindOrder(ByVal oTradePlan As ITradePlan, ByVal sSearchString As String, ByVal bToken As Boolean, ByRef oOrderStep As ITradeStep, ByRef oOrderCondition As ITradeCondition, ByRef oTradePlanOrder As ITradePlanOrder) As Boolean
        For Each oStep As ITradeStep In oTradePlan.Steps
            For Each oCondition As ITradeCondition In oStep.Conditions
                If (oCondition.ConditionType = ITradeCondition.enuConditionType.enuPreCondition) OrElse _
                    (oCondition.ConditionType = ITradeCondition.enuConditionType.enuPositionSize) Then
                    For Each oDice As ITradePlanOrder In oCondition.Orders
                        If (bToken AndAlso StrComp(oDice.OrderToken, sSearchString, vbTextCompare) = 0) OrElse _
                            (Not bToken AndAlso StrComp(oDice.OrderNumber, sSearchString, vbTextCompare) = 0) Then
                            oOrderStep = oStep
                            oOrderCondition = oCondition
                            oTradePlanOrder = oDice
                            Return True
                        End If
                    Next
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns positions instead of objects; all three are -1 when nothing matches.
    ''' </summary>
    Private Function FindOrderEx(ByVal oTradePlan As ITradePlan, ByVal sSearchString As String, ByVal bToken As Boolean, ByRef nStep As Integer, ByRef nCondition As Integer, ByRef nOrder As Integer) As Boolean
        Dim oStep As ITradeStep
        Dim nStp As Integer
        Dim oCondition As ITradeCondition
        Dim nCond As Integer
        Dim oTradePlanOrder As ITradePlanOrder
        Dim nOrd As Integer

        nStep = -1
        nCondition = -1
        nOrder = -1

        For nStp = 0 To oTradePlan.Steps.Count - 1
            oStep = oTradePlan.Steps(nStp)
            For nCond = 0 To oStep.Conditions.Count - 1
                oCondition = oStep.Conditions(nCond)
                If (oCondition.ConditionType = ITradeCondition.enuConditionType.enuPreCondition) OrElse _
                   (oCondition.ConditionType = ITradeCondition.enuConditionType.enuPositionSize) Then
                    For nOrd = 0 To oCondition.Orders.Count - 1
                        oTradePlanOrder = oCondition.Orders(nOrd)
                        If (bToken AndAlso StrComp(oTradePlanOrder.OrderToken, sSearchString, vbTextCompare) = 0) OrElse _
                            (Not bToken AndAlso StrComp(oTradePlanOrder.OrderNumber, sSearchString, vbTextCompare) = 0) Then
                            nStep = nStp
                            nCondition = nCond
                            nOrder = nOrd
                            Return True
                        End If
                    Next
                End If
            Next

        Next

        Return False
    End Function

    ''' <summary>
    ''' A stop-limit type is both limit and stop, so it must be tested first or the plain limit
    ''' branch would catch it. Comparing with bOK = True runs a branch only when its test is True.
    ''' </summary>
    Private Sub UpdateSubmittedPrice(ByVal oTPOrder As ITradePlanOrder, ByVal oOrder As IOrder)
        Dim bOK As Boolean = True
        If bOK = (COrderUtils.IsLimitOrder(oTPOrder.OrderType) And COrderUtils.IsStopOrder(oTPOrder.OrderType)) Then
            oTPOrder.SubmittedPrice = oOrder.LimitPrice
            oTPOrder.SubmittedStopPrice = oOrder.StopPrice
        ElseIf bOK = COrderUtils.IsLimitOrder(oTPOrder.OrderType) Then
            oTPOrder.SubmittedPrice = oOrder.LimitPrice
        ElseIf bOK = COrderUtils.IsStopOrder(oTPOrder.OrderType) Then
            oTPOrder.SubmittedPrice = oOrder.StopPrice
        ElseIf bOK = COrderUtils.IsTrailingOrder(oTPOrder.OrderType) Then
            ' IT 1864: per issue 1822/5 change trailing stops to not lock in the price, allow
            ' additional change redo 1822/5 to choose the current stop setting when placing a trail order
            oTPOrder.SubmittedStopPrice = oOrder.TrailOffset
        Else
            ' Types that are not limit, stop or trailing take the last traded price as their
            ' level.
            oTPOrder.SubmittedPrice = oOrder.LastPrice
        End If
    End Sub

    ''' <summary>
    ''' For a plan still on step 0, open orders for the underlyer are cancelled first. If that
    ''' fails, the trader is alerted and the plan stays open and unsaved.
    ''' </summary>
    Private Sub CompleteTradePlan(ByVal oTradePlan As ITradePlan, ByVal oPosition As IPosition, ByVal dCompletedDate As Date, Optional ByVal bCancelled As Boolean = False)
        Dim oAlert As frmAlert
        Dim sError As String

        With oTradePlan
            ' Turn off the draw on the fibs again if on
            CloseEditSession(.Symbol, .Country, .Exchange, .SymbolType)

            ' Clear any open notifications.
            moClient.ClearOpenNotifications(.AccountName, .Symbol, .Country, .Exchange, .SymbolType)

            ' Clean up any remaining open orders if plan has not yet executed
            ' There is no reason to think about a nonexecuting plan having a stale open order
            ' Cancelling orders for an executing plan will be done in a later preprocessing rule
            ' Fix for Bug 2437..Do not check for existing open orders for a plan with an option contract
            If .CurrentStep = 0 Then
                If moClient.CancelOrdersByUnderlyer(.AccountName, .Symbol, .Country, .Exchange, .SymbolType, sError) = False Then
                    ' If there are still active orders, popup an alert and let the trader handle the cancellations
                    oAlert = New frmAlert
                    oAlert.ShowAlert(TL("Existing orders remain!"), TL("Cancelling orders when closing plan for '%1' failed with reason: '%2'.", .Symbol, sError), 60)

                    CLogUtils.LogIt(String.Format("{0}, {1}: Cancelling orders during plan completion failed (Trade Plan: {2}, Cancelled: {3}, Date: {4})", .Symbol, .Exchange, oTradePlan.TradePlanBase, bCancelled, dCompletedDate), CLogUtils.enuLogFrequency.enuDetailed)
                    Exit Sub
                End If
            End If

            ' The plan is marked complete only after the cancel step has succeeded or was not
            ' needed.
            .Completed = True
            .CompletedDate = dCompletedDate

            ' TTP 2728 - Either Save or delete the trade plan based on how it is completed
            If bCancelled = True Then
                ' A cancelled plan is deleted and dropped from the active cache. A normally
                ' completed plan is saved with its completed flag and stays in the cache.
                DeleteTradePlan(oTradePlan, moClient.Name)
                moActiveCache.Remove(.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
                moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType) ' Refresh chart to remove the chart graphic
            Else
                UpdateTradePlan(moClient.Name, oTradePlan)
            End If

            ' A recall is sent only for a cancelled plan that can be recalled; every other case
            ' sends a normal update.
            If bCancelled AndAlso CanRecallTrade(.AccountName, .Symbol, .Country, .Exchange, .SymbolType) Then
                TransmitTradeRecall(.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
            Else
                TransmitTradeUpdate(.AccountName, .Symbol, .Country, .Exchange, .SymbolType, oPosition, Nothing, False)
            End If

            CLogUtils.LogIt(String.Format("{0}, {1}: Trade Plan completed (Trade Plan: {2}, Cancelled: {3}, Date: {4})", .Symbol, .Exchange, oTradePlan.TradePlanBase, bCancelled, dCompletedDate), CLogUtils.enuLogFrequency.enuDetailed)
        End With
    End Sub

    ''' <summary>
    ''' A missing file is skipped, and the cache entry is removed whether or not a file existed.
    ''' </summary>
    Private Sub DeleteTemplate(ByVal sTemplateName As String)
        Dim oInfo As FileInfo

        oInfo = New FileInfo(CTradePlanUtils.TemplatePath & sTemplateName & CTradePlanUtils.TemplateExtension)
        If oInfo.Exists = True Then
            oInfo.Delete()
        End If

        If gcolTemplates.ContainsKey(sTemplateName) Then
            gcolTemplates.Remove(sTemplateName)
        End If
    End Sub
#End Region

End Class
