' Handles the trade plan manager's reactions to incoming market data and analysis events, and its
' entry points for creating and editing trade plans. Data callbacks refresh the series held by an
' open Trade Manager or Quick Trade window. They also look up each account's active plan in
' moActiveCache and pass prices to PreProcessPlan, followed by trade throttle checks. Creation
' validates the symbol type and replaces an idle cached plan. It may auto-enter a plan built from
' a template, and otherwise hands off to the remote-mode or real-mode creator. Editing picks
' between the Quick Trade window and the Trade Manager window, reusing the forms kept in
' moTradeQuickCopy and moTradeManagerCopy, while mbInCreateTradePlan blocks nested creation calls.
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTUtility100
Imports EvveRen
Imports VTIndicators100

Partial Public Class CTradePlanManager
    Implements ITradePlanManager
    Implements IOrderEventsNotify
    Implements IPositionEventsNotify
    Implements IOTDataNotify
    Implements IOTDataNotifyTicks
    Implements INSAnalyzeNotify

    ''' <summary>
    ''' INI key read from the "Brokerage Options" section; it is consulted only for toolbar trades,
    ''' and when absent auto-entry stays off.
    ''' </summary>
    Private Const INI_ITEM_AUTO_ENTER As String = "Auto Enter Trade"

    ''' <summary>
    ''' Re-entry guard for CreateTradePlanInternal: set at the start of its Try block and cleared in
    ''' Finally; while it is set, another call does nothing and returns False.
    ''' </summary>
    Private mbInCreateTradePlan As Boolean

    ''' <summary>
    ''' Only RealTimeUpdate messages do work. For each of the two trade windows, when its symbol,
    ''' periodicity and compression match, the series is fetched again from moDataManager and handed
    ''' to the window. An empty series is treated as a closed session.
    ''' </summary>
    Public Sub NotifyChange(ByVal oRTData As IOTRTData, ByVal nMessage As enuDataChangedType,
                            ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTDataNotify.NotifyChange

        Dim sStackTrace As String = String.Empty

        Try
            If nMessage = enuDataChangedType.RealTimeUpdate Then
                Dim odp As CNSDPBase
                If Not moTradeManager Is Nothing Then
                    ' The Trade Manager window gets a new series only until its plan is submitted;
                    ' after that, updates for it are ignored here.
                    If Not moTradeManager.PlanSubmitted AndAlso moTradeManager.SymbolPCMatch(oRTData,
                                                                                             nPeriodicity,
                                                                                             nCompression) Then
                        With oRTData
                            odp = moDataManager.GetDP(.Symbol, .Country, .Exchange, .SymbolType, nPeriodicity, nCompression)
                        End With
                        ' A series with no records closes the Trade Manager window through its
                        ' SessionClosed handler instead of passing it empty data.
                        If odp.NumRec > 0 Then
                            moTradeManager.DP = odp
                        Else
                            moTradeManager_SessionClosed()
                        End If
                    End If
                End If
                If Not moTradeQuick Is Nothing Then
                    If moTradeQuick.SymbolPCMatch(oRTData, nPeriodicity, nCompression) Then
                        With oRTData
                            odp = moDataManager.GetDP(.Symbol, .Country, .Exchange, .SymbolType, nPeriodicity, nCompression)
                        End With
                        If odp.NumRec > 0 Then
                            moTradeQuick.DP = odp
                        Else
                            ' A Quick Trade window marked KeepOnDesktop stays open in symbol-only
                            ' mode when its data empties; otherwise it is closed like the manager.
                            If moTradeQuick.KeepOnDesktop Then
                                moTradeQuick.SymbolOnlyMode()
                            Else
                                moTradeQuick_SessionClosed()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackTrace)
            ' Only exceptions accepted by FilterNativeException are caught; the filter fills
            ' sStackTrace with native stack details, which are appended to the managed trace in
            ' the log. Exceptions the filter rejects propagate to the caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Sub

    ''' <summary>
    ''' Tick notifications do no work in this handler; prices reach active plans through
    ''' NotifyTrades instead.
    ''' </summary>
    Public Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotifyTicks.NotifyTick, IOTDataNotify.NotifyTick

        Dim sStackTrace As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Sub

    ''' <summary>
    ''' Subscriber name for the tick interface, built as the client name plus a fixed suffix.
    ''' </summary>
    Private ReadOnly Property IOTDataNotifyTicksName() As String Implements IOTDataNotifyTicks.Name
        Get
            Dim sStackTrace As String = String.Empty
            Dim sReturnString As String
            Try
                sReturnString = moClient.Name & "-TradePlanManager"
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
            End Try
            ' If the filter caught an exception, sReturnString was never assigned and Nothing is
            ' returned.
            Return sReturnString
        End Get
    End Property

    ''' <summary>
    ''' For every account holding an active plan on the traded symbol, feeds prices to
    ''' PreProcessPlan and then runs the throttle check. Calculated periods are evaluated once at
    ''' the last bar's close. Otherwise each distinct in-session tick is evaluated at its own price
    ''' and time, with the tick flag set to True.
    ''' </summary>
    Public Sub NotifyTrades(ByVal oRTData As IOTRTData, ByRef afTicks() As Single, ByRef adTimes() As Date) Implements IOTDataNotifyTicks.NotifyTrades

        Dim sStackTrace As String = String.Empty
        Dim oTicksUsed As ArrayList
        Dim dLastBarTime As Date
        Dim fLastBarClose As Double
        Dim nLastBarNum As Integer
        Dim nCtr As Integer

        Dim oAccount As IAccount
        Dim odp As CNSDPBase
        Dim oPlan As ITradePlan
        Dim sAccount As String

        Try
            ' Each guard returns silently: during disposal, without a client or active cache, or
            ' when the client does not support the current mode.
            If mbDisposing Then Exit Sub
            If moClient Is Nothing Then Exit Sub
            If moActiveCache Is Nothing Then Exit Sub
            If Not moClient.SupportedMode(moOTUtility.Mode) Then Exit Sub

            For Each oAccount In moClient.AccountCollection.Accounts

                sAccount = oAccount.AccountName

                If moActiveCache.Contains(sAccount, oRTData.Symbol, oRTData.Country, oRTData.Exchange, oRTData.SymbolType) Then

                    oPlan = moActiveCache.GetPlan(sAccount, oRTData.Symbol, oRTData.Country, oRTData.Exchange, oRTData.SymbolType)
                    ' Plan processing needs a plan, at least one tick, and a
                    ' periodicity/compression pair that IsPCValid accepts; without them only the
                    ' throttle check below runs.
                    If Not oPlan Is Nothing AndAlso Not afTicks Is Nothing AndAlso afTicks.Length > 0 AndAlso
                    CTradePlanUtils.IsPCValid(oPlan.Periodicity, oPlan.Compression, moOTUtility) Then

                        odp = CType(oRTData.DP(oPlan.Periodicity, oPlan.Compression), CNSDPBase)

                        ' Exit Sub, not a skip: a missing or empty series for this account's plan
                        ' ends the callback for every remaining account too.
                        If odp Is Nothing OrElse odp.NumRec <= 0 Then Exit Sub

                        ' The plan's TPExchange must match the trading period's exchange, compared
                        ' case-insensitively; a mismatch also ends the whole callback.
                        If StrComp(oPlan.TPExchange, odp.TradePeriod(oPlan.Periodicity, oPlan.Compression).Exchange, vbTextCompare) <> 0 Then Exit Sub

                        ' Calculated periods ignore the individual ticks and use the last bar's
                        ' close and time, with the tick flag False.
                        If odp.Period.Calculated Then

                            moDataManager.GetLastBarInfo(odp, False, nLastBarNum, dLastBarTime, fLastBarClose)
                            PreProcessPlan(oPlan, odp, fLastBarClose, dLastBarTime, False)
                        Else

                            ' Tracks prices already seen in this batch. Example: ticks 10.25,
                            ' 10.50, 10.25 call PreProcessPlan for 10.25 and 10.50 only, each with
                            ' the time of its first occurrence. A price is recorded even when its
                            ' tick falls outside the session, so a later in-session tick at that
                            ' price is skipped.
                            oTicksUsed = New ArrayList

                            For nCtr = 0 To afTicks.Length - 1

                                ' Do not want to use the same level twice, especially for simulation mode.
                                If Not oTicksUsed.Contains(afTicks(nCtr)) Then

                                    ' adTimes is indexed in step with afTicks, so both arrays must
                                    ' have the same length; InSession filters by the tick's time
                                    ' for the plan's trading period.
                                    If odp.TradePeriod(oPlan.Periodicity, oPlan.Compression).InSession(adTimes(nCtr)) Then PreProcessPlan(oPlan, odp, afTicks(nCtr), adTimes(nCtr), True)
                                    oTicksUsed.Add(afTicks(nCtr))

                                End If

                            Next nCtr

                        End If

                    End If

                    ' Runs for each account found in the cache, whether or not the plan was
                    ' processed above.
                    NotifyThrottleChokeTrades(sAccount, oRTData.Symbol, oRTData.Country, oRTData.Exchange, oRTData.SymbolType)

                End If

            Next oAccount

            Exit Sub
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try

    End Sub

    ''' <summary>
    ''' Subscriber name for the analysis interface; unlike the tick-interface name, it has no
    ''' exception filter.
    ''' </summary>
    Private ReadOnly Property oINSAnalyzeNotifyName() As String Implements INSAnalyzeNotify.Name
        Get
            Return moClient.Name & "-TradePlanManager"
        End Get
    End Property

    ''' <summary>
    ''' On an analysis vote, re-evaluates each account's active plan for the symbol at the close of
    ''' the last bar of the plan's own series. When that pass leaves the plan completed, its trade
    ''' throttle entry is removed and logged.
    ''' </summary>
    Private Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentSignalOP As Integer, ByVal nPreviousSignalOP As Integer, ByVal nCurrentSignalEnum As enuSignals, ByVal nPrevSignalEnum As enuSignals) Implements INSAnalyzeNotify.NotifyVote

        Dim dLastBarTime As Date
        Dim fLastBarClose As Double
        Dim nLastBarNum As Integer
        Dim oAccount As IAccount
        Dim odp As CNSDPBase
        Dim oPlan As ITradePlan
        Dim sAccount As String
        Dim sBroker As String
        Dim sKey As String

        If mbDisposing Then Exit Sub

        If Not moTradeThrottle Is Nothing Then
            ' The throttle UI is flagged for refresh on every vote, before any of the filters
            ' below can exit.
            moTradeThrottle.mbThrottleUpdateUI = True
        End If

        ' Votes on periodicities ordered below EndOfDay are ignored unless the simulation mode is
        ' on.
        If nPeriodicity < enuPeriodicity.EndOfDay AndAlso Not moOTUtility.SimMode Then Exit Sub

        If Not moClient.SupportedMode(moOTUtility.Mode) Then Exit Sub

        For Each oAccount In moClient.AccountCollection.Accounts

            sAccount = oAccount.AccountName

            If moActiveCache.Contains(sAccount, sSymbol, sCountry, sExchange, nSymbolType) Then

                oPlan = moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType)

                ' The series uses the plan's periodicity and compression, not those of the vote; a
                ' missing series or an exchange mismatch ends processing for all remaining
                ' accounts.
                odp = moDataManager.GetDP(sSymbol, sCountry, sExchange, nSymbolType, oPlan.Periodicity, oPlan.Compression)
                If odp Is Nothing Then Exit Sub

                If StrComp(oPlan.TPExchange, odp.TradePeriod(oPlan.Periodicity, oPlan.Compression).Exchange, vbTextCompare) <> 0 Then Exit Sub

                moDataManager.GetLastBarInfo(odp, False, nLastBarNum, dLastBarTime, fLastBarClose)
                PreProcessPlan(oPlan, odp, fLastBarClose, dLastBarTime, False)

                ' The throttle key is built with the default broker's name, so it matches only
                ' entries created under that broker for this account and symbol.
                If oPlan.Completed Then
                    sBroker = goBrokerManager.DefaultBroker.Broker
                    sKey = CTradePlanUtils.CreateKey(sBroker, sAccount, sSymbol, sCountry, sExchange, nSymbolType)

                    ' A missing throttle collection ends the callback instead of moving to the
                    ' next account.
                    If mcolThrottleTrades Is Nothing Then Exit Sub
                    If mcolThrottleTrades.ContainsKey(sKey) Then
                        mcolThrottleTrades.Remove(sKey)
                        LogTradeThrottle(String.Format("{0}, {1}: Tradeplan no longer active; Broker: {2}, Account{3}.", sSymbol, sExchange, sBroker, sAccount), False, TRADE_THROTTLE_LOG)
                    End If
                End If

            End If

        Next oAccount

        Exit Sub

    End Sub

    Private Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern
    End Sub

    ''' <summary>
    ''' Flags the throttle UI for refresh. In simulation mode, it copies the throttle trades into a
    ''' SortedList and re-checks each one in key order. The loop walks this fixed copy, so changes
    ''' made to mcolThrottleTrades during the calls do not shift the indices.
    ''' </summary>
    Private Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle
        If Not moTradeThrottle Is Nothing Then
            moTradeThrottle.mbThrottleUpdateUI = True
            If moOTUtility.SimMode Then
                If mcolThrottleTrades Is Nothing Then Exit Sub
                Dim odic As New SortedList(Of String, TypeThrottleTrade)
                Dim nCtr As Integer
                For nCtr = 0 To mcolThrottleTrades.Count - 1
                    odic.Add(mcolThrottleTrades.Keys(nCtr), mcolThrottleTrades.Values(nCtr))
                Next
                Dim oThrottleTrade As TypeThrottleTrade
                For nCtr = 0 To odic.Count - 1
                    oThrottleTrade = odic.Values(nCtr)
                    NotifyThrottleChokeTrades(oThrottleTrade.sAccount, oThrottleTrade.oSymbol.sSymbol, oThrottleTrade.oSymbol.sCountry, oThrottleTrade.oSymbol.sExchange, oThrottleTrade.oSymbol.nSymbolType)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False without setting sError when disposing, with no data, when disconnected, while
    ''' a data download is busy, or during a nested call. Otherwise it checks the symbol type and
    ''' clears an idle cached plan. It may start a plan from a template when auto-entry applies, and
    ''' otherwise returns the result of the remote-mode or real-mode creator.
    ''' </summary>
    Private Function CreateTradePlanInternal(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal nOrderAction As IOrder.enuOrderAction, ByVal sProfile As String, ByVal bDragging As Boolean, ByVal nTradeInterface As modBrokerageUtility.enuTradeInterface, ByVal bToolbarTrade As Boolean, ByRef sError As String) As Boolean

        Dim bAutoEnter As Boolean

        If Me.mbDisposing Then
            ' Calling object is being destroyed, nothing going on
        ElseIf oDP Is Nothing OrElse oDP.NumRec <= 0 OrElse moClient Is Nothing OrElse (Not moClient.Connected) OrElse
            (Not goOmniDataDownload Is Nothing AndAlso goOmniDataDownload.Busy) OrElse Me.mbInCreateTradePlan Then
        Else

            Dim nPermitted As Boolean

            ' The Finally below clears this flag on every exit from the Try block, including each
            ' early Return.
            Me.mbInCreateTradePlan = True

            Try

                nPermitted = True
                ' Only Stock, StockSpread, Future, FutureSpread, ForexType, IndexOption and
                ' MutualFund pass this test. Spreads also require the pair-trader authorization,
                ' and futures are refused for continuous contracts. Example: an Option symbol
                ' fails the first test and returns False with the first error text.
                If oDP.SymbolType <> enuSymbolType.Future AndAlso
                oDP.SymbolType <> enuSymbolType.FutureSpread AndAlso
                oDP.SymbolType <> enuSymbolType.ForexType AndAlso
                oDP.SymbolType <> enuSymbolType.IndexOption AndAlso
                oDP.SymbolType <> enuSymbolType.Stock AndAlso
                oDP.SymbolType <> enuSymbolType.StockSpread AndAlso
                oDP.SymbolType <> enuSymbolType.MutualFund Then
                    sError = TL("Trading any security other than a Stock, Stock Spread, Future, Future Spread, Forex, Index Option, or Mutual Fund symbol is not allowed.")
                    nPermitted = False
                ElseIf oDP.SymbolType = enuSymbolType.FutureSpread OrElse
                oDP.SymbolType = enuSymbolType.StockSpread Then
                    If Not modTradePlanEngine.goSecurity.AuthorizedPairTrader Then
                        sError = TL("Trading manually created spreads is not allowed.")
                        nPermitted = False
                    End If
                ElseIf oDP.SymbolType = enuSymbolType.Future Then
                    If CTradePlanUtils.IsContinuousContract(oDP.Symbol) Then
                        sError = TL("Trading continuous contracts is not allowed.")
                        nPermitted = False
                    End If
                End If

                ' When a check failed, sError is set and execution drops to the final Return
                ' False.
                If nPermitted Then

                    Dim nOrderType As IOrder.enuOrderType
                    Dim oUtils As CIni
                    Dim oOrderSupport As IOrderSupport
                    oOrderSupport = moClient.OrderSupport()

                    ' Set the default order type
                    dEntryPrice = COrderUtils.RoundPrice(dEntryPrice, oDP.TickSize)
                    ' The entry price is already rounded to the tick size at this point.
                    ' Auto-entry is read only for toolbar trades and defaults to False; the order
                    ' type defaults to MarketAuto.
                    oUtils = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                    If bToolbarTrade Then
                        bAutoEnter = oUtils.LoadData("Brokerage Options", INI_ITEM_AUTO_ENTER, False)
                    End If
                    nOrderType = oUtils.LoadData("Brokerage Options", "Default Order Type", IOrder.enuOrderType.MarketAuto)
                    oUtils.Dispose()

                    Dim oPlan As ITradePlan
                    Dim bJunk As Boolean
                    Dim nJunk As Integer
                    Dim oTTemplate As ITradePlanTemplate
                    ' A plan that is started but not completed blocks creation. Any other cached
                    ' plan for the default account, whether unstarted or completed, is removed so
                    ' the new plan can take its place.
                    oPlan = GetActiveTradePlan(moClient.DefaultAccount.AccountName, oDP, bJunk, bJunk, nJunk, nJunk)
                    If Not oPlan Is Nothing Then
                        If oPlan.Started AndAlso Not oPlan.Completed Then
                            sError = TL("An active plan already exists for symbol '%1'.", oDP.Symbol)
                            Return False
                        End If
                        moActiveCache.Remove(moClient.DefaultAccount.AccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
                    End If

                    ' With no order action, auto-entry is skipped and the action defaults to Buy
                    ' for the creators below.
                    If nOrderAction <> IOrder.enuOrderAction.None Then
                        If bAutoEnter Then
                            ' The template comes from the default template name and the profile;
                            ' when none is found, creation fails with an error naming the default
                            ' template.
                            oTTemplate = DetermineTemplate(msDefaultTemplate, sProfile, oDP)

                            If Not oTTemplate Is Nothing Then

                                Dim oSymbol As INSSymbol
                                ' Auto-entry needs symbol information, so composite or custom
                                ' symbols stop here with an error.
                                If Not moOTUtility.GetSymbolInfo(oDP.Symbol, oDP.Country, oSymbol) Then
                                    sError = TL("Could not obtain symbol information for the symbol. " & vbCrLf & "Ensure this is not a composite chart or custom symbol of some kind.")
                                    Return False
                                End If

                                ' Option-target templates need freshly updated options data; in
                                ' Real mode the series must also report an option chain.
                                If oTTemplate.Target = ITradePlanTemplate.enuTemplateTarget.Option Then
                                    Dim sOptionError As String
                                    If Not CTradePlanUtils.UpdateOptionsData(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, False, sOptionError) Then
                                        sError = TL("Options data could not be updated for %1 - %2. Please try again later.", oDP.Symbol, sOptionError)
                                        Return False
                                    End If

                                    If goGlobals.Mode = enuMode.Real AndAlso Not (oDP.OptionData.HasChain) Then
                                        sError = TL("The given symbol '%1' does not have an option chain available, please try again later.", oDP.Symbol)
                                        Return False
                                    End If
                                End If

                                ' A non-positive entry price is replaced by the tick-rounded close
                                ' of the entry record.
                                If dEntryPrice <= 0 Then
                                    dEntryPrice = COrderUtils.RoundPrice(oDP.Close(nEntryRec), oDP.TickSize)
                                End If

                                ' The long plan is used only for a Buy at or above the rounded
                                ' close, with a tolerance of 0.00001; every other case takes the
                                ' short plan. Example: with a close of 50.00, a Buy at 50.00 gets
                                ' LongPlan, while a Buy at 49.75 gets ShortPlan.
                                If nOrderAction = IOrder.enuOrderAction.Buy AndAlso
                                    CompareDoubles(dEntryPrice, COrderUtils.RoundPrice(oDP.Close(nEntryRec), oDP.TickSize), 0.00001) >= 0 Then
                                    oPlan = oTTemplate.LongPlan
                                Else
                                    oPlan = oTTemplate.ShortPlan
                                End If

                                SetupTradePlan(oPlan, oSymbol, oDP, sProfile, bDragging, nOrderType, dEntryPrice, String.Empty)

                                'No Quantity becouse the rules were not passed
                                If oPlan.InitialQuantity > 0 Then

                                    ' The plan starts immediately only when setup produced a
                                    ' positive quantity; otherwise execution falls through to the
                                    ' remote-mode or real-mode creation below.
                                    StartTradePlan(oPlan, False, False)
                                    Return True

                                End If

                            Else
                                sError = TL("The Trade Plan template for '%1' could not be found.", msDefaultTemplate)
                                Return False
                            End If

                        End If
                    Else
                        nOrderAction = IOrder.enuOrderAction.Buy
                    End If

                    ' Remote real-time mode uses its own creator; every other mode goes to the
                    ' real-mode creator, which also receives the trade interface.
                    If moOTUtility.Mode = enuMode.RealTimeRemoteMode Then

                        Return CreateTradePlanRemoteMode(oOrderSupport, oDP, nEntryRec, dEntryPrice, nOrderAction,
                                                     sProfile, bDragging, nOrderType, sError)
                    Else

                        Return CreateTradePlanRealMode(oOrderSupport, oDP, nEntryRec, dEntryPrice, nOrderAction,
                                                   sProfile, bDragging, nTradeInterface, nOrderType, sError)

                    End If


                End If
            Finally
                Me.mbInCreateTradePlan = False
            End Try
        End If

        ' Reached after a failed guard or a refused symbol type.
        Return False

    End Function

    ''' <summary>
    ''' For the Quick interface, adding a stop is checked first: option positions or orders, or a
    ''' position fully covered by pending closing orders, require the Trade Manager. The user is
    ''' asked to confirm the switch. All other cases go to the Quick Trade window, or directly to
    ''' the manager path for other interfaces.
    ''' </summary>
    Private Function EditTradePlanInternal(ByVal sAccount As String, ByVal oDP As CNSDPBase, ByVal dCurrentPrice As Double, ByVal bAddStop As Boolean, ByVal nTradeInterface As modBrokerageUtility.enuTradeInterface, ByRef sError As String) As Boolean
        If nTradeInterface = modBrokerageUtility.enuTradeInterface.Quick Then
            Dim bHasOptionPositions As Boolean
            Dim bNakedDerivative As Boolean
            If bAddStop Then
                With oDP
                    Dim oAddStopExistingPlan As ITradePlan
                    Dim oAddStopPositionManager As IPositionManager
                    Dim oAddStopOrders As List(Of IOrder)
                    Dim oAddStopPosition As IPosition
                    Dim oAddStopOrder As IOrder
                    ' Positions and orders are read for the cached plan's account, or for the
                    ' default account when no plan is cached.
                    oAddStopExistingPlan = moActiveCache.GetPlan(sAccount, .Symbol, .Country, .Exchange, .SymbolType)
                    If Not oAddStopExistingPlan Is Nothing Then
                        oAddStopPositionManager = moClient.OpenPositionCollection().Position(oAddStopExistingPlan.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
                        oAddStopOrders = moClient.OpenOrderCollection.OrdersByUnderlyer(oAddStopExistingPlan.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
                    Else
                        oAddStopPositionManager = moClient.OpenPositionCollection().Position(moClient.DefaultAccount.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
                        oAddStopOrders = moClient.OpenOrderCollection.OrdersByUnderlyer(moClient.DefaultAccount.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
                    End If

                    If Not oAddStopPositionManager Is Nothing Then
                        For Each oAddStopPosition In oAddStopPositionManager.Positions
                            ' Option positions count only with a nonzero aggregate quantity, while
                            ' option orders below count regardless of size.
                            bHasOptionPositions = oAddStopPosition.SymbolType = enuSymbolType.Option AndAlso oAddStopPosition.AggregateQuantity <> 0
                            If bHasOptionPositions Then Exit For
                        Next
                    End If

                    If Not bHasOptionPositions AndAlso Not oAddStopOrders Is Nothing AndAlso oAddStopOrders.Count > 0 Then
                        For Each oAddStopOrder In oAddStopOrders
                            bHasOptionPositions = oAddStopOrder.SymbolType = enuSymbolType.Option
                            If bHasOptionPositions Then Exit For
                        Next
                    End If

                    ' Runs only when naked positions are disallowed. The position counts as fully
                    ' covered when pending closing orders equal its closeable quantity. Example:
                    ' long 100 with 100 pending to sell and 100 closeable gives True; short 100
                    ' with 100 pending to buy also gives True, since Math.Abs removes the sign.
                    If Not bHasOptionPositions AndAlso Not oAddStopPositionManager Is Nothing AndAlso Not moClient.AllowNaked Then
                        oAddStopPosition = oAddStopPositionManager.Position(.Symbol, .SymbolType)
                        If Not oAddStopPosition Is Nothing Then
                            bNakedDerivative = ((oAddStopPosition.AggregateQuantity > 0 AndAlso oAddStopPosition.PendingSellQuantity = oAddStopPosition.CloseableQuantity) _
                                OrElse (oAddStopPosition.AggregateQuantity < 0 AndAlso oAddStopPosition.PendingBuyQuantity = Math.Abs(oAddStopPosition.CloseableQuantity)))
                        End If
                    End If
                End With
            End If
            ' Both flags stay False when no stop is being added, so plain edits always go to the
            ' Quick Trade path.
            If bHasOptionPositions OrElse bNakedDerivative Then
                Dim sMessage As String
                If bHasOptionPositions Then
                    sMessage = TL("Stops based on the chart cannot be added via the Quick Trade interface for positions containing options.  Do you want to use Trade Manager instead?")
                Else
                    sMessage = TL("Adding another stop requires the stop to be a virtual and this cannot be done via the Quick Trade interface.  Do you want to use Trade Manager instead?")
                End If
                Dim eResult As MsgBoxResult = MsgBox(sMessage, MsgBoxStyle.YesNoCancel, TL("Trade Manager Required"))
                ' Only Yes switches to the manager; No and Cancel return False and leave sError
                ' unchanged.
                If eResult = MsgBoxResult.Yes Then
                    Return EditTradePlanViaManager(sAccount, oDP, dCurrentPrice, bAddStop, modBrokerageUtility.enuTradeInterface.Manager, sError)
                Else
                    Return False
                End If
            Else

                Dim nRec As Integer = CTradePlanUtils.GetLastRec(oDP)

                ' The Quick Trade window is created on first use from the kept copy and bound to
                ' the default account, or to Nothing when there is no default account.
                If moTradeQuick Is Nothing Then
                    Dim oOrderSupport As IOrderSupport
                    oOrderSupport = moClient.OrderSupport()
                    Dim sQuickAccount As String
                    If Not moClient.DefaultAccount Is Nothing Then
                        sQuickAccount = moClient.DefaultAccount.AccountName
                    End If
                    moTradeQuick = moTradeQuickCopy
                    moTradeQuick.Initialize(moOTUtility, oOrderSupport, sQuickAccount, mcolAllStops)
                End If

                ' The Quick Trade update uses no order action, the Generic order type and the
                ' current profile, and passes on whether a stop is being added.
                Return UpdateQuickTradeInternal(oDP, nRec, dCurrentPrice, IOrder.enuOrderAction.None, moOTUtility.ProfileName, False, IOrder.enuOrderType.Generic, bAddStop, String.Empty)
            End If
        Else
            Return EditTradePlanViaManager(sAccount, oDP, dCurrentPrice, bAddStop, nTradeInterface, sError)
        End If
    End Function

    ''' <summary>
    ''' Reuses an open Trade Manager for the same symbol whose plan is not yet submitted, adding a
    ''' virtual stop when asked. Otherwise it closes that window and clones the active plan. It then
    ''' builds the template list, gathers related orders and positions, subscribes to data for the
    ''' symbol and shows the manager.
    ''' </summary>
    Private Function EditTradePlanViaManager(ByVal sAccount As String, ByVal oDP As CNSDPBase, ByVal dCurrentPrice As Double, ByVal bAddStop As Boolean, ByVal nTradeInterface As modBrokerageUtility.enuTradeInterface, ByRef sError As String) As Boolean
        Dim nJunk As Integer
        Dim nQuantity As Integer
        Dim nSelectedStep As Integer
        Dim nOptionItem As Integer
        Dim oOrderSupport As IOrderSupport
        Dim oPosManager As IPositionManager
        Dim oTradeStep As ITradeStep
        Dim oSymbol As INSSymbol
        Dim oPlan As ITradePlan
        Dim bNakedDerivative As Boolean
        Dim oPositions As List(Of IPosition)
        Dim oOrders As List(Of IOrder)
        Dim oParentOrders As New List(Of IOrder)
        Dim oTemplates As List(Of String)

        oOrders = New List(Of IOrder)
        oPositions = New List(Of IPosition)

        If mbDisposing Then Exit Function

        If oDP Is Nothing OrElse oDP.NumRec <= 0 Then
            Exit Function
        End If

        ' Any open Quick Trade window is closed before the manager is reused or shown.
        If Not moTradeQuick Is Nothing Then
            moTradeQuick_SessionClosed()
        End If

        oOrderSupport = moClient.OrderSupport()

        ' Reuse path: the stop is added to the plan held by the window, the window is updated and
        ' restored, and True is returned without reading the cache.
        If Not moTradeManager Is Nothing AndAlso Not moTradeManager.PlanSubmitted AndAlso moTradeManager.SymbolMatch(oDP) Then
            moTradeManager.GetValues(oPlan, bNakedDerivative)
            If bAddStop Then
                Call AddVirtualStopToPlan(oPlan, oDP, dCurrentPrice, nSelectedStep, nOptionItem)
                moTradeManager.UpdateTradePlan(oPlan, moTradeManager.CopyLongPlan, False, False)
                moTradeManager.SetSelections(nSelectedStep, nOptionItem)
            End If
            moTradeManager.WindowState = Windows.Forms.FormWindowState.Normal
            moTradeManager.BringToFront()
            Return True
        Else
            ' Closes a manager window showing another symbol or an already submitted plan before a
            ' new one is built.
            moTradeManager_SessionClosed()

            ' Market-type symbols are refused with the same message as symbols without available
            ' information.
            If Not moOTUtility.GetSymbolInfo(oDP.Symbol, oDP.Country, oSymbol) OrElse oDP.SymbolType = enuSymbolType.Market Then
                sError = TL("Could not obtain symbol information for the symbol. " & vbCrLf & "Ensure this is not a composite chart or custom symbol of some kind.")
                Return False
            End If

            oPlan = GetActiveTradePlan(sAccount, oDP, bNakedDerivative, bNakedDerivative, nJunk, nJunk)


            If Not oPlan Is Nothing Then
                ' Edits are made on a clone, leaving the cached plan object unchanged while the
                ' window works on it.
                oPlan = oPlan.Clone(mcolAllStops, moOTUtility)

                If bAddStop Then
                    AddVirtualStopToPlan(oPlan, oDP, dCurrentPrice, nSelectedStep, nOptionItem)
                Else
                    nSelectedStep = oPlan.CurrentStep
                    nOptionItem = 0
                End If

                ' A plan whose template targets multiple legs can be edited only from a
                ' FutureSpread or StockSpread chart.
                If oPlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.Multi Then
                    If Not oDP.SymbolType = enuSymbolType.FutureSpread AndAlso Not oDP.SymbolType = enuSymbolType.StockSpread Then
                        sError = "You already have a trade plan with this symbol in a spread."
                        Return False
                    End If
                End If

                oPosManager = moClient.OpenPositionCollection.Position(oPlan.AccountName, oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType)
                oTemplates = GetProperTemplateNames(oDP, oPosManager, oOrderSupport)
                ' "Custom" is offered only in the Manager interface or for a plan already marked
                ' custom, and the list is sorted afterwards.
                If nTradeInterface = modBrokerageUtility.enuTradeInterface.Manager OrElse oPlan.CustomPlan Then
                    oTemplates.Add("Custom")
                    oTemplates.Sort()
                End If

                ' The only value used from this call is nQuantity, which is passed to the manager
                ' as the quantity.
                moOTUtility.CurrentOrderDetails(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, Date.MinValue,
                                                Date.MinValue, nQuantity, Nothing, 0, Nothing)

                ' The plan is extended unless a stop is being added or the Option interface is in
                ' use.
                If Not bAddStop AndAlso nTradeInterface <> modBrokerageUtility.enuTradeInterface.Option Then
                    oPlan.ExtendPlan(oOrderSupport, oDP, False, Nothing)
                End If

                oTradeStep = oPlan.Steps(oPlan.CurrentStep)
                ' For plain edits, the selection becomes the current step with option item -1,
                ' replacing the 0 set earlier; when adding a stop, the values from
                ' AddVirtualStopToPlan are kept.
                If Not bAddStop Then
                    nSelectedStep = oPlan.CurrentStep
                    nOptionItem = -1
                End If

                Call GetOrdersPositions(oParentOrders, oOrders, oPositions, oDP)

                With oSymbol
                    ' Subscribes this manager to data for the symbol, which drives the
                    ' NotifyChange refreshes of the manager window's series.
                    moDataManager.Notify(.Symbol, .Country, .Exchange, .SymbolType, Me)
                End With

                ' The manager form is created once and then reused for each edit.
                If moTradeManagerCopy Is Nothing Then
                    moTradeManagerCopy = New frmTradeManager
                End If
                moTradeManager = moTradeManagerCopy
                moTradeManager.Initialize(Me, oTemplates, oPlan, oPosManager, oSymbol,
                                              moDataManager, oDP, Nothing, moOTUtility,
                                              oOrderSupport, mcolAllStops,
                                              oParentOrders, oOrders, oPositions, nQuantity)


                ' The window opens on the chosen interface with the computed step and option
                ' selection.
                moTradeManager.ShowUI(nTradeInterface, bAddStop, nSelectedStep, nOptionItem)
            Else
                sError = TL("The trade plan does not exist anymore so it cannot be edited.")
                Return False
            End If
            Return True
        End If

    End Function

End Class
