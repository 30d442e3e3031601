' Prepares, starts, saves and broadcasts trade plans for the trade plan manager. SetupTradePlan
' fills a new plan from a chart's data: its symbol fields, the direction of a dragged entry and an
' initial quantity. StartTradePlan replaces any cached plan for the same account and symbol,
' cancels that symbol's open orders that the new plan does not own, caches and saves the plan,
' compiles its script and hands it to ProcessPlan. Plans are stored in the TradePlans table
' through UpdateTradePlan, with mbUpdateBusy deferring nested saves to EnsurePlansAreUpdated.
' Trade IDs from moSWLiveTradeServer are kept in mcolSWLiveTrades under TradeKey strings;
' TransmitTradeUpdate adds entries, TransmitTradeRecall removes them and InitTrades rebuilds the
' map from the server.
Option Strict On
Option Explicit On

Imports dao
Imports System.IO
Imports System.Reflection

Imports DravoNo
Imports VTUtility100
Imports EvveRen
Imports VTBrokerageUI100

Partial Public Class CTradePlanManager
    Implements ITradePlanManager
    Implements IOrderEventsNotify
    Implements IPositionEventsNotify
    Implements IOTDataNotify
    Implements IOTDataNotifyTicks
    Implements INSAnalyzeNotify

    Private mbProcessBusy As Boolean
    Private mbRefreshBusy As Boolean
    ''' <summary>
    ''' Set while UpdateTradePlan is writing. A nested call does not write; it flags the plan with
    ''' UpdateInDB so that EnsurePlansAreUpdated saves it later.
    ''' </summary>
    Private mbUpdateBusy As Boolean

    ''' <summary>
    ''' Copies AdjustedOffset back into the live offsets. A limit order gets it as LimitOffset
    ''' unless bStopPrice is True. A stop or trailing order gets it as StopOffset. An order type
    ''' that counts as both limit and stop, called with bStopPrice False, ends with both offsets
    ''' equal to AdjustedOffset.
    ''' </summary>
    Private Sub RevertAdjustedLevels(ByVal oOrder As ITradePlanOrder, ByVal bStopPrice As Boolean)
        If COrderUtils.IsLimitOrder(oOrder.OrderType) And bStopPrice = False Then
            oOrder.LimitOffset = oOrder.AdjustedOffset
        End If
        If COrderUtils.IsStopOrder(oOrder.OrderType) OrElse COrderUtils.IsTrailingOrder(oOrder.OrderType) Then
            oOrder.StopOffset = oOrder.AdjustedOffset
        End If
    End Sub

    ''' <summary>
    ''' Fills a plan from a chart before it is shown or started. It does nothing unless the plan has
    ''' steps and oDP holds records. The order type, direction and quantity it sets are read later
    ''' by TranslatePlan, EnsureActualPriceUnit and the trade size calculation.
    ''' </summary>
    Private Sub SetupTradePlan(ByVal oTradePlan As ITradePlan, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal sProfile As String, ByVal bDragging As Boolean, ByVal nDefaultOrderType As IOrder.enuOrderType, ByVal dEntryPrice As Double, ByVal sAccount As String)
        Dim nOrderType As Integer
        Dim nLastRec As Integer
        Dim oCondition As ITradeCondition
        Dim oOrder As ITradePlanOrder = Nothing
        Dim dLastClose As Double

        If Not oTradePlan Is Nothing Then
            If oTradePlan.Steps.Count <= 0 Then
                Exit Sub
            End If
            If Not oDP Is Nothing Then
                If oDP.NumRec <= 0 Then
                    Exit Sub
                End If
                ' Option symbols always trade as spreads. For other symbols, an Unknown default
                ' type falls back to mnAutomaticOrderType.
                If oDP.SymbolType <> enuSymbolType.Option Then
                    If nDefaultOrderType = IOrder.enuOrderType.Unknown Then
                        nDefaultOrderType = mnAutomaticOrderType
                    End If
                Else
                    nDefaultOrderType = IOrder.enuOrderType.Spread
                End If
                oTradePlan.Symbol = oDP.Symbol
                oTradePlan.Country = oDP.Country
                oTradePlan.Exchange = oDP.Exchange
                oTradePlan.SymbolType = oDP.SymbolType
                oTradePlan.Periodicity = oDP.Periodicity
                oTradePlan.Compression = oDP.Compression
                ' TPExchange comes from the trade period for this periodicity and compression, so
                ' it may differ from oDP.Exchange.
                oTradePlan.TPExchange = oDP.TradePeriod(oDP.Periodicity, oDP.Compression).Exchange
                CreateSpreadPlan(oTradePlan, False)
                ' A negative last record means there is no usable bar, and the rest of the setup
                ' is skipped.
                nLastRec = CTradePlanUtils.GetLastRec(oDP)
                If nLastRec >= 0 Then
                    dLastClose = oDP.Close(nLastRec)
                    ' Only a dragged custom plan gets an order here: the first order of the first
                    ' condition of the first step. Otherwise oOrder stays Nothing and the
                    ' direction block below is skipped.
                    If oTradePlan.CustomPlan Then
                        If bDragging Then
                            oCondition = oTradePlan.Steps(0).Conditions(0)
                            oOrder = oCondition.Orders()(0)
                            oOrder.OrderType = nDefaultOrderType
                        End If
                    End If
                    TranslatePlan(oTradePlan)
                    ' The account must be set after TranslatePlan and before the plan is sized or
                    ' saved.
                    If sAccount IsNot Nothing AndAlso sAccount.Length > 0 Then
                        'Prefer passed in account
                        oTradePlan.AccountName = sAccount
                    ElseIf moClient IsNot Nothing AndAlso moClient.DefaultAccount IsNot Nothing Then
                        'Fallback to the default account
                        oTradePlan.AccountName = moClient.DefaultAccount.AccountName
                    End If
                    If Not oOrder Is Nothing Then
                        If bDragging Then
                            ' The entry's side of the last close picks the direction. With a close
                            ' of 100 and an entry of 105, a stop order becomes a buy stop at 105
                            ' and a limit order a sell limit at 105. At 95 they become a sell stop
                            ' and a buy limit at 95. Other types become a plain buy or sell. An
                            ' entry equal to the close keeps the existing action.
                            If dEntryPrice > dLastClose Then
                                If COrderUtils.IsStopOrder(oOrder.OrderType) Then
                                    oOrder.OrderAction = IOrder.enuOrderAction.Buy
                                    oOrder.StopOffset = CDbl(dEntryPrice)
                                    oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.SetPrice
                                ElseIf COrderUtils.IsLimitOrder(oOrder.OrderType) Then
                                    oOrder.OrderAction = IOrder.enuOrderAction.Sell
                                    oOrder.LimitOffset = CDbl(dEntryPrice)
                                    oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.SetPrice
                                Else
                                    oOrder.OrderAction = IOrder.enuOrderAction.Buy
                                End If
                            ElseIf dEntryPrice < dLastClose Then
                                If COrderUtils.IsStopOrder(oOrder.OrderType) Then
                                    oOrder.OrderAction = IOrder.enuOrderAction.Sell
                                    oOrder.StopOffset = CDbl(dEntryPrice)
                                    oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.SetPrice
                                ElseIf COrderUtils.IsLimitOrder(oOrder.OrderType) Then
                                    oOrder.OrderAction = IOrder.enuOrderAction.Buy
                                    oOrder.LimitOffset = CDbl(dEntryPrice)
                                    oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.SetPrice
                                Else
                                    oOrder.OrderAction = IOrder.enuOrderAction.Sell
                                End If
                            End If
                            ' LongSide is recomputed from the final action even when the entry
                            ' equals the close.
                            oTradePlan.LongSide = (oOrder.OrderAction = IOrder.enuOrderAction.Buy)
                        End If
                    End If
                    ' This must run after the direction block, so that set-price levels still at
                    ' zero take the last close as their price.
                    EnsureActualPriceUnit(oTradePlan, dLastClose)
                    ' nOrderType starts at zero and is passed to this call. It is then used as the
                    ' order type for sizing.
                    moOTUtility.CurrentOrderDetails( _
                        oDP.Symbol, _
                        oDP.Country, _
                        oDP.Exchange, _
                        oDP.SymbolType, _
                        oDP.Periodicity, _
                        oDP.Compression, _
                        DateTime.MinValue, _
                        DateTime.MinValue, _
                        nOrderType, _
                        Nothing, _
                        0, _
                        Nothing _
                        )
                    ' The INI is read from the profile database. The Finally block disposes it
                    ' even when sizing throws.
                    Dim oINI As New CIni(CDBUtils.ProfileDBPath(sProfile), CDBUtils.INITableName)
                    Try
                        ' Sizing uses the last bar's date and close and the default account. The
                        ' quantity comes from the AllocationControl parameters and is stored as a
                        ' Single.
                        Dim oTradeSize As New CTradeSize(oSymbol, oDP.Date(nLastRec), dLastClose, CInt(nOrderType), moClient.OrderSupport, sProfile, False)
                        oTradeSize.UpdateAccount(moClient.DefaultAccount.AccountName)
                        Dim params As CTradeSize.TypeTradeSizeParameters = oTradeSize.LoadParameters(oINI, _
                                "AllocationControl", oDP)
                        oTradePlan.InitialQuantity = CSng(oTradeSize.VTGetMethodQuantity(oDP, params, True))
                    Finally
                        oINI.Dispose()
                    End Try
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Makes a plan live. The account and symbol key is read up front because the cache lookups,
    ''' the removal and the tick subscription all use it. A restarted plan keeps the original start
    ''' date. A new plan is first saved with Started False, and marked started only after its script
    ''' is compiled.
    ''' </summary>
    Private Sub StartTradePlan(ByVal oTradePlan As ITradePlan, ByVal bLiveEdit As Boolean, ByVal bFromUI As Boolean)
        Dim sError As String
        Dim sCompileError As String
        Dim dtPlan As DateTime
        Dim sAccount As String = oTradePlan.AccountName
        Dim sSymbol As String = oTradePlan.Symbol
        Dim sCountry As String = oTradePlan.Country
        Dim sExchange As String = oTradePlan.Exchange
        Dim nSymbolType As enuSymbolType = oTradePlan.SymbolType
        Dim nPeriodicity As enuPeriodicity = oTradePlan.Periodicity
        Dim nCompression As Short = oTradePlan.Compression

        ' A plan from a trade window waits for the user's word when its data is not current.
        If bFromUI AndAlso Not DataCurrentApproved(oTradePlan) Then Exit Sub

        ' An unfinished plan already cached for this key is being edited live. The new plan takes
        ' its place and inherits Started and StartDate. If that plan has completed in the
        ' meantime, the edit is rejected and nothing is changed.
        If moActiveCache.Contains(sAccount, sSymbol, sCountry, sExchange, nSymbolType) Then
            Dim oActivePlan As ITradePlan = moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
            If Not oActivePlan.Completed Then
                'This should force a restart of this trade plan.
                'since the parameters may have changed such that we need to ovewrite the live orders
                'with new orders.
                oTradePlan.Started = True
                oTradePlan.StartDate = oActivePlan.StartDate
                Dim oOrders As List(Of IOrder) = moClient.OpenOrderCollection.OrdersByUnderlyer(oTradePlan.AccountName, oTradePlan.Symbol, oTradePlan.Country, oTradePlan.Exchange, oTradePlan.SymbolType)
                Dim oOrder As IOrder
                For Each oOrder In oOrders
                    Dim oStep As ITradeStep = Nothing
                    Dim oCondition As ITradeCondition = Nothing
                    Dim oPlanOrder As ITradePlanOrder = Nothing
                    ' An open order is kept if the new plan holds it by token or, failing that, by
                    ' order number. Only orders matching neither are cancelled. A failed cancel
                    ' shows a 60-second alert and a once-per-day log line, and the loop goes on.
                    If Not FindOrder(oTradePlan, oOrder.Token, True, oStep, oCondition, oPlanOrder) Then
                        Dim oPStep As ITradeStep = Nothing
                        Dim oPCondition As ITradeCondition = Nothing
                        Dim oPOrder As ITradePlanOrder = Nothing
                        If Not FindOrder(oTradePlan, oOrder.OrderNumber, False, oPStep, oPCondition, oPOrder) Then
                            If Not moClient.CancelOrder(oOrder.OrderNumber, sError) Then
                                Dim frmAlert As New frmAlert
                                frmAlert.ShowAlert(TL("Canceling Order Failed!"), TL("Canceling Trade Plan Order for '%1' failed with reason: '%2'.", oTradePlan.Symbol, LTrim(sError)), 60)
                                CLogUtils.LogIt(String.Format("{0}, {1}: Order '{2}' failed to cancel for reason '{3}'.", oTradePlan.Symbol, oTradePlan.Exchange, oOrder.OrderNumber, sError), CLogUtils.enuLogFrequency.OncePerDay)
                            End If
                        End If
                    End If
                Next
                ' The old plan must leave the cache before the new one is added below.
                moActiveCache.Remove(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
            Else
                MsgBox(TL("The trade plan you were editing has completed while your were editing it.") & vbNewLine & TL("The changes cannot be applied, please re-apply a new trade plan."), vbInformation, TL("Trade Plan Submission Failure"))
                Exit Sub
            End If
        Else
            ' A live edit with no cached plan means that plan ended during the edit, so the edit
            ' is dropped. A fresh plan is saved as not started, which UpdateTradePlan stores as
            ' inactive.
            If bLiveEdit Then
                'We have a live trade plan in edit mode but nothing
                MsgBox(TL("The trade plan you were editing has completed while changes were being made.") & vbNewLine & TL("The changes you have made cannot be submitted."), vbInformation, TL("Trade Plan Submission Failure"))
                Exit Sub
            Else
                oTradePlan.Started = False
            End If
        End If
        moActiveCache.Add(sSymbol, sCountry, sExchange, nSymbolType, oTradePlan)
        UpdateTradePlan(moClient.Name, oTradePlan)
        With oTradePlan
            ' Only plans without option orders are transmitted. A missing trade ID (-1) makes this
            ' an add rather than an update.
            If Not .HasOptionOrders Then
                Dim lTradeID As Long = GetTradeID(.AccountName, _
                    .Symbol, .Country, .Exchange, .SymbolType)
                TransmitTradeUpdate(.AccountName, _
                        .Symbol, .Country, .Exchange, _
                        .SymbolType, Nothing, Nothing, (lTradeID < 0))
            End If
        End With

        ' A compile error is only reported. The plan is still started and processed.
        If Not CVBAUtils.CompilePlan(moOTUtility.Mode, oTradePlan, sCompileError) Then
            MsgBox(TL("A compiler error was encountered with your VBA Script: '%1'", sCompileError), MsgBoxStyle.Information, TL("VBA Compiler Error"))
        End If
        oTradePlan.Started = True
        ' Me subscribes to ticks for the symbol. If no data provider follows, the plan stays
        ' cached and started but is not processed now.
        moDataManager.NotifyTicks(sSymbol, sCountry, sExchange, nSymbolType, Me)
        Dim oDP As CNSDPBase = moDataManager.GetDP(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
        If oDP Is Nothing Then Exit Sub
        Dim nLastRec As Integer
        Dim nQuoteTime As Double
        ' GetLastBarInfo supplies the quote time that ProcessPlan receives.
        moDataManager.GetLastBarInfo(oDP, False, nLastRec, dtPlan, nQuoteTime)
        CLogUtils.LogIt(String.Format("{0}, {1}: Trade Plan Started", sSymbol, sExchange), CLogUtils.enuLogFrequency.OncePerDay)
        ProcessPlan(oTradePlan, oDP, nQuoteTime, bFromUI)
    End Sub

    ''' <summary>
    ''' Walks every order in every condition of every step. Any stop or limit level in SetPrice
    ''' units that is zero or negative takes the last close. For example, a limit order with
    ''' LimitOffset 0 and a close of 52.3 gets a limit of 52.3. Levels in other units and positive
    ''' set prices are left as they are.
    ''' </summary>
    Private Sub EnsureActualPriceUnit(ByRef oTradePlan As ITradePlan, ByVal dLastClose As Double)
        Dim oSteps As List(Of ITradeStep) = oTradePlan.Steps
        Dim oStep As ITradeStep
        Dim oConditions As List(Of ITradeCondition)
        Dim oCondition As ITradeCondition
        Dim oOrders As List(Of ITradePlanOrder)
        Dim oOrder As ITradePlanOrder
        For Each oStep In oSteps
            oConditions = oStep.Conditions
            For Each oCondition In oConditions
                oOrders = oCondition.Orders()
                For Each oOrder In oOrders
                    If COrderUtils.IsStopOrder(oOrder.OrderType) Then
                        If oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.SetPrice Then
                            If oOrder.StopOffset <= 0 Then
                                oOrder.StopOffset = dLastClose
                            End If
                        End If
                    End If
                    If COrderUtils.IsLimitOrder(oOrder.OrderType) Then
                        If oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.SetPrice Then
                            If oOrder.LimitOffset <= 0 Then
                                oOrder.LimitOffset = dLastClose
                            End If
                        End If
                    End If
                Next oOrder
            Next oCondition
        Next oStep
    End Sub

    ''' <summary>
    ''' Attaches a plan to an existing open position. It does nothing if the plan has no steps, a
    ''' plan is already cached for this key, oDP has no usable bar, or the plan has already started.
    ''' Only an open position with active entries reaches the function overload. bApplied is set
    ''' only there; otherwise the caller's value is left as it was.
    ''' </summary>
    Private Sub ApplyTradePlanToPosition(ByVal oDP As CNSDPBase, ByRef oTradePlan As ITradePlan, ByRef bApplied As Boolean)
        Dim oPosition As IPositionManager

        If Not oTradePlan Is Nothing Then
            If oTradePlan.Steps.Count <= 0 Then
                Exit Sub
            End If
            With oTradePlan
                If moActiveCache.Contains(.AccountName, .Symbol, .Country, .Exchange, .SymbolType) Then
                    Exit Sub
                End If
                Dim nLastRec As Integer = CTradePlanUtils.GetLastRec(oDP)
                If nLastRec < 0 Then
                    Exit Sub
                Else
                    Dim dtInitialization As DateTime = oDP.Date(nLastRec)
                    If Not .Started Then
                        oPosition = moClient.OpenPositionCollection.Position( _
                            .AccountName, _
                            .Symbol, _
                            .Country, _
                            .Exchange, _
                            .SymbolType)
                        If Not oPosition Is Nothing Then
                            If oPosition.NumActive > 0 Then
                                'There wasn't an active plan for this position.  Create a new plan based on this
                                bApplied = ApplyTradePlanToPosition(oPosition, oDP, oTradePlan)

                            End If
                        End If
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the template in the recordset's current row. It reads TradePlanData into a template
    ''' object, with blank symbol fields, Stock and Unspecified, then writes it back through
    ''' TemplateToBinary into the same field. At EOF it does nothing.
    ''' </summary>
    Private Sub EnsureTemplate(ByVal oRS As Recordset, ByVal sTemplateName As String)
        Dim oReader As BinaryReader
        Dim oPlan As ITradePlanTemplate

        If Not oRS.EOF Then
            'if the template we just retrieved is the 
            'old Entry/Exit template then we need to
            'rewrite the template to the database...
            oPlan = New CTradePlanTemplate
            oReader = CDBUtils.ReadBinaryData(oRS.Fields("TradePlanData"))
            oPlan.FromBinary("", _
                             "", _
                             "", _
                             "", _
                             enuSymbolType.Stock, _
                             enuPeriodicity.Unspecified, _
                             0, _
                             "", _
                             mcolAllStops, _
                             moOTUtility, _
                             oReader)
            ' Edit must come before the field is rewritten, and Update commits the row. The reader
            ' is closed only after the write.
            oRS.Edit()
            TemplateToBinary(oPlan, oRS.Fields("TradePlanData"))
            oRS.Update(UpdateTypeEnum.dbUpdateRegular, False)
            oReader.Close()
            oReader = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Saves cached plans whose earlier save was deferred because UpdateTradePlan was busy.
    ''' </summary>
    Private Sub EnsurePlansAreUpdated()
        Dim oTradePlan As ITradePlan
        If Not moActiveCache Is Nothing Then
            For Each oTradePlan In moActiveCache.CachedPlans
                If oTradePlan.UpdateInDB Then
                    UpdateTradePlan(moClient.Name, oTradePlan)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The WHERE clause repeats the key that UpdateTradePlan uses to find its row, so the row
    ''' removed is the one that was saved. String values go through SQLFixup; enums are written as
    ''' integers.
    ''' </summary>
    Private Sub DeleteTradePlan(ByVal oTradePlan As ITradePlan, ByVal sBroker As String)
        ' This match includes the AccountName term, so it removes only this account's row for
        ' this broker, symbol and chart.
        Dim sSQL As String = "Delete From [TradePlans] Where " & _
            "[Brokerage] = '" & VTLoadSave100.modGeneral.SQLFixup(sBroker) & "' AND " & _
            "      [Symbol] = '" & _
            VTLoadSave100.modGeneral.SQLFixup(oTradePlan.Symbol) & "' AND " & _
            "      [Country] = '" & _
            VTLoadSave100.modGeneral.SQLFixup(oTradePlan.Country) & "' AND " & _
            "      [Exchange] = '" & _
            VTLoadSave100.modGeneral.SQLFixup(oTradePlan.Exchange) & "' AND " & _
            "      [SymbolType] = " & _
            CInt(oTradePlan.SymbolType) & " AND " & _
            "      [Periodicity] = " & _
            CInt(oTradePlan.Periodicity) & " AND " & _
            "      [Compression] = " & _
            CInt(oTradePlan.Compression) & " AND " & _
            "      [AccountName] = '" & _
            VTLoadSave100.modGeneral.SQLFixup(oTradePlan.AccountName) & "'"

        moBrokerageDB.Execute(sSQL)
    End Sub

    ''' <summary>
    ''' Inserts or updates one TradePlans row, keyed on broker, symbol, country, exchange, symbol
    ''' type, periodicity, compression and account. It re-saves the whole plan blob each time, then
    ''' refreshes the chart.
    ''' </summary>
    Private Sub UpdateTradePlan(ByVal sBroker As String, ByVal oTradePlan As ITradePlan)
        Dim oRS As Recordset
        Dim sSQL As String

        ' A call made while another save is running is deferred rather than written, by marking
        ' the plan UpdateInDB.
        If mbUpdateBusy Then
            oTradePlan.UpdateInDB = True
            Exit Sub
        Else
            mbUpdateBusy = True
        End If
        Try
            sSQL = "Select * From [TradePlans] Where " & _
                "[Brokerage] = '" & VTLoadSave100.modGeneral.SQLFixup(sBroker) & "' AND " & _
                "      [Symbol] = '" & VTLoadSave100.modGeneral.SQLFixup(oTradePlan.Symbol) & "' AND " & _
                "      [Country] = '" & VTLoadSave100.modGeneral.SQLFixup(oTradePlan.Country) & "' AND " & _
                "      [Exchange] = '" & VTLoadSave100.modGeneral.SQLFixup(oTradePlan.Exchange) & "' AND " & _
                "      [SymbolType] = " & CInt(oTradePlan.SymbolType) & " AND " & _
                "      [Periodicity] = " & CInt(oTradePlan.Periodicity) & " AND " & _
                "      [Compression] = " & CInt(oTradePlan.Compression) & " AND " & _
                "      [AccountName] = '" & VTLoadSave100.modGeneral.SQLFixup(oTradePlan.AccountName) & "'"

            oRS = moBrokerageDB.OpenRecordset( _
                sSQL, _
                RecordsetTypeEnum.dbOpenDynaset, _
                Missing.Value, _
                Missing.Value)

            ' A new row gets its key columns and TPExchange. An existing row keeps those columns
            ' and has its data cleared before the plan is serialized again.
            If oRS.EOF Then
                oRS.AddNew()
                oRS.Fields("Brokerage").Value = sBroker
                oRS.Fields("AccountName").Value = oTradePlan.AccountName
                oRS.Fields("Symbol").Value = oTradePlan.Symbol
                oRS.Fields("Country").Value = oTradePlan.Country
                oRS.Fields("Exchange").Value = oTradePlan.Exchange
                oRS.Fields("SymbolType").Value = oTradePlan.SymbolType
                oRS.Fields("Periodicity").Value = oTradePlan.Periodicity
                oRS.Fields("Compression").Value = oTradePlan.Compression
                oRS.Fields("TPExchange").Value = oTradePlan.TPExchange
            Else
                oRS.Edit()
                oRS.Fields("TradePlanData").Value = Nothing
            End If
            ' Active is True only for a plan that has started and not completed. A plan saved from
            ' StartTradePlan with Started False is therefore stored as inactive.
            oRS.Fields("Active").Value = (oTradePlan.Started AndAlso Not oTradePlan.Completed)

            TradePlanToBinary(oTradePlan, oRS.Fields("TradePlanData"))

            oRS.Update(UpdateTypeEnum.dbUpdateRegular, False)
            oRS.Close()
            ' UpdateInDB is cleared only after a successful write. If the write throws, the
            ' Finally block still clears mbUpdateBusy, but the plan is not marked for a retry.
            oTradePlan.UpdateInDB = False
            moOTUtility.RefreshChart(oTradePlan.Symbol, _
                oTradePlan.Country, _
                oTradePlan.Exchange, _
                oTradePlan.SymbolType)
        Finally
            mbUpdateBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Sends a trade's current state to moSWLiveTradeServer. It needs a connection, a symbol type
    ''' other than Forex or Option, and for an update an existing positive trade ID. The account
    ''' must be known and set up for GetSendTradesToElite. There must also be a cached plan or an
    ''' open position for the symbol.
    ''' </summary>
    Private Sub TransmitTradeUpdate( _
        ByVal sAccountName As String, _
        ByVal sSymbol As String, _
        ByVal sCountry As String, _
        ByVal sExchange As String, _
        ByVal nSymbolType As enuSymbolType, _
        ByVal oPosition As IPosition, _
        ByVal oOrder As IOrder, _
        ByVal bAdd As Boolean)

        If Not moSWLiveTradeServer Is Nothing Then
            If Not moSWLiveTradeServer.Connected Then Exit Sub
            If nSymbolType = enuSymbolType.Forex OrElse _
               nSymbolType = enuSymbolType.Option Then
                Exit Sub
            End If
            Dim lTradeID As Long
            If Not bAdd Then
                lTradeID = GetTradeID(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)
                If lTradeID <= 0 Then Exit Sub
            End If

            Dim oAccount As IAccount = Nothing
            Dim sEliteAccountValue As String = ""
            Dim nEliteAccountNumber As Integer = -1
            Dim dLastClose As Double = 0.0
            Dim nPeriodicity As enuPeriodicity
            Dim nCompression As Short

            If moClient.AccountCollection.ContainsAccount(sAccountName) Then
                oAccount = moClient.AccountCollection.Account(sAccountName)
            End If
            If Not oAccount Is Nothing AndAlso _
                moOTUtility.GetSendTradesToElite(moClient.Broker, oAccount.AccountName, sEliteAccountValue, nEliteAccountNumber) Then
                Dim oTP As ITradePlan = Nothing
                ' Bars follow the cached plan's periodicity and compression. Without a cached
                ' plan, daily bars with compression 1 are used.
                If moActiveCache.Contains(sAccountName, sSymbol, sCountry, sExchange, nSymbolType) Then
                    oTP = moActiveCache.GetPlan(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)
                    nPeriodicity = oTP.Periodicity
                    nCompression = oTP.Compression
                Else
                    nPeriodicity = enuPeriodicity.Daily
                    nCompression = 1
                End If
                Dim oDP As CNSDPBase = moDataManager.GetDP(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
                If oDP Is Nothing Then Exit Sub

                ' The last price is the last bar's close. With no bars it is the position's exit
                ' price if positive, otherwise its last price. It stays 0 when there are neither
                ' bars nor a position.
                If oDP.NumRec > 0 Then
                    dLastClose = oDP.Close(oDP.NumRec - 1)
                ElseIf Not oPosition Is Nothing Then
                    If oPosition.ExitPrice > 0 Then
                        dLastClose = oPosition.ExitPrice
                    Else
                        dLastClose = oPosition.LastPrice
                    End If
                End If
                ' With no position passed in, the open position for this account and symbol is
                ' looked up, and the symbol's entry is taken from it.
                If oPosition Is Nothing Then
                    Dim oPositions As IPositionManager
                    oPositions = moClient.OpenPositionCollection.Position(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)
                    If Not oPositions Is Nothing Then
                        oPosition = oPositions.Position(sSymbol, nSymbolType)
                    End If
                End If
                If Not oTP Is Nothing OrElse Not oPosition Is Nothing Then
                    Dim oOrders As List(Of IOrder) = moClient.OpenOrderCollection.OrdersByUnderlyer( _
                        sAccountName, _
                        sSymbol, _
                        sCountry, _
                        sExchange, _
                        nSymbolType)
                    Dim nTradePlanState As ITradePlan.TypeTradePlanState = TradePlanState(oDP, 0)

                    If Not moSWLiveTradeServer Is Nothing AndAlso moSWLiveTradeServer.Connected Then
                        Dim oArgs As New CSWLiveTradeServerAPI.CTransmitArgs
                        oArgs.Broker = moClient.Name
                        oArgs.AccountName = oAccount.AccountName
                        oArgs.AccountEquity = oAccount.CurrentEquity()
                        oArgs.Add = bAdd
                        oArgs.AllOrders = oOrders
                        oArgs.Symbol = sSymbol
                        oArgs.Country = sCountry
                        oArgs.Exchange = sExchange
                        oArgs.SymbolType = nSymbolType
                        oArgs.Periodicity = nPeriodicity
                        oArgs.Compression = nCompression
                        oArgs.TradePlanState = nTradePlanState
                        oArgs.TickSize = oDP.TickSize
                        oArgs.LastPrice = dLastClose
                        oArgs.EventOrder = oOrder
                        oArgs.Position = oPosition
                        ' An add sends -1. When the transmit succeeds, the value then held in
                        ' oArgs.TradeID is stored against this key.
                        If oArgs.Add Then
                            oArgs.TradeID = -1
                        Else
                            oArgs.TradeID = lTradeID
                        End If

                        If moSWLiveTradeServer.TransmitTrade(oArgs) Then
                            If bAdd Then
                                AddTradeID(sAccountName, sSymbol, sCountry, sExchange, nSymbolType, oArgs.TradeID)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Withdraws a trade from the server and forgets its ID. Forex and Option symbols are skipped
    ''' entirely. When connected, a trade that CanRecallTrade refuses keeps its ID. When not
    ''' connected, the local ID is dropped without a recall.
    ''' </summary>
    Private Sub TransmitTradeRecall( _
        ByVal sAccountName As String, _
        ByVal sSymbol As String, _
        ByVal sCountry As String, _
        ByVal sExchange As String, _
        ByVal nSymbolType As enuSymbolType)

        If nSymbolType = enuSymbolType.Forex OrElse _
            nSymbolType = enuSymbolType.Option Then
            Exit Sub
        End If

        If Not moSWLiveTradeServer Is Nothing AndAlso moSWLiveTradeServer.Connected Then
            If Not CanRecallTrade(sAccountName, sSymbol, sCountry, sExchange, nSymbolType) Then Exit Sub
            Dim lTradeID As Long = GetTradeID(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)
            If lTradeID > 0 Then
                moSWLiveTradeServer.RecallTradePlan(lTradeID)
            End If
        End If

        DeleteTradeID(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    ''' <summary>
    ''' Rebuilds mcolSWLiveTrades from the server's trade list. It starts by clearing the map, so
    ''' when there is no connection the map stays empty.
    ''' </summary>
    Private Sub InitTrades()
        'This function will wipe out any new trade that isn't being tracked anymore.
        'To do this we will see what trades SW has in its tacker that isn't anywhere
        'inside of OT.  They will be deleted from SW.
        Dim lTrades() As Long
        Dim sBrokers() As String
        Dim sAccounts() As String
        Dim sSymbols() As String
        Dim sExchanges() As String
        Dim sCountries() As String
        Dim nSymbolTypes() As enuSymbolType
        Dim bPlanExists As Boolean
        Dim bPositionExists As Boolean
        Dim listOfBadTrades As New List(Of Long)

        mcolSWLiveTrades.Clear()
        If Not moSWLiveTradeServer Is Nothing AndAlso moSWLiveTradeServer.Connected Then
            Dim nTradeCount As Integer = moSWLiveTradeServer.GetTrades(lTrades, sBrokers, sAccounts, sSymbols, sExchanges, sCountries, nSymbolTypes)
            Dim nIndex As Integer
            For nIndex = 0 To nTradeCount - 1
                'We don't want trades from any other plugin to get in the way
                'so we are going to only look at trades this plugin transmitted
                If StrComp(moClient.Name, sBrokers(nIndex), CompareMethod.Text) <> 0 Then
                    Continue For
                End If
                Dim oSymbol As INSSymbol = Nothing
                moOTUtility.GetSymbolInfo(sSymbols(nIndex), sExchanges(nIndex), oSymbol)
                ' A trade whose symbol cannot be resolved is neither kept nor recalled.
                If oSymbol Is Nothing Then Continue For
                With oSymbol
                    bPlanExists = moActiveCache.Contains(sAccounts(nIndex), .Symbol, .Country, .Exchange, .SymbolType)
                    bPositionExists = moClient.OpenPositionCollection.ContainsPosition(sAccounts(nIndex), .Symbol, .Country, .Exchange, .SymbolType)
                    If bPlanExists OrElse bPositionExists Then
                        Dim sTradeKey As String = TradeKey(sAccounts(nIndex), .Symbol, .Country, .Exchange, .SymbolType)
                        mcolSWLiveTrades.Add(sTradeKey, lTrades(nIndex))
                    Else
                        listOfBadTrades.Add(lTrades(nIndex))
                    End If
                End With
            Next
        End If

        ' Trades with no cached plan and no open position are recalled only after the scan has
        ' finished.
        For Each _tradeId As Long In listOfBadTrades
            moSWLiveTradeServer.RecallTradePlan(_tradeId)
        Next
    End Sub

    ''' <summary>
    ''' Stores the server's trade ID under the TradeKey for this account and symbol.
    ''' </summary>
    Private Sub AddTradeID( _
        ByVal sAccountName As String, _
        ByVal sSymbol As String, _
        ByVal sCountry As String, _
        ByVal sExchange As String, _
        ByVal nSymbolType As enuSymbolType, _
        ByVal lTradeID As Long)

        Dim sKey As String = TradeKey(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)
        mcolSWLiveTrades.Add(sKey, lTradeID)
    End Sub

    ''' <summary>
    ''' Returns -1 when no ID is stored. Callers treat any value of zero or less as having no trade.
    ''' </summary>
    Private Function GetTradeID( _
        ByVal sAccountName As String, _
        ByVal sSymbol As String, _
        ByVal sCountry As String, _
        ByVal sExchange As String, _
        ByVal nSymbolType As enuSymbolType) As Long

        Dim sKey As String = TradeKey(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)
        If mcolSWLiveTrades.ContainsKey(sKey) Then
            Return mcolSWLiveTrades.Item(sKey)
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Removes the stored ID and asks the server to drop its cached copy. The server is asked only
    ''' when the server object exists, whether connected or not.
    ''' </summary>
    Private Sub DeleteTradeID( _
        ByVal sAccountName As String, _
        ByVal sSymbol As String, _
        ByVal sCountry As String, _
        ByVal sExchange As String, _
        ByVal nSymbolType As enuSymbolType)

        Dim sKey As String = TradeKey(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)
        Dim lTradeID As Long
        If mcolSWLiveTrades.ContainsKey(sKey) Then
            lTradeID = mcolSWLiveTrades.Item(sKey)
            mcolSWLiveTrades.Remove(sKey)
            If Not moSWLiveTradeServer Is Nothing Then
                moSWLiveTradeServer.CleanTradeCache(lTradeID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A trade may be recalled only when the account sends trades, no plan is cached for the key,
    ''' and no open position has active or pending entries. For example, a position with NumActive 0
    ''' and NumPending 0 does not block a recall.
    ''' </summary>
    Private Function CanRecallTrade( _
        ByVal sAccountName As String, _
        ByVal sSymbol As String, _
        ByVal sCountry As String, _
        ByVal sExchange As String, _
        ByVal nSymbolType As enuSymbolType) As Boolean

        Dim nEliteAccountNumber As Integer
        Dim sEliteAccountValue As String

        If Not moOTUtility.GetSendTradesToElite(moClient.Broker, sAccountName, sEliteAccountValue, nEliteAccountNumber) Then
            Return False
        End If

        If moActiveCache.Contains( _
            sAccountName, _
            sSymbol, _
            sCountry, _
            sExchange, _
            nSymbolType) Then
            'We are still trading this plan
            Return False
        End If

        If moClient.OpenPositionCollection.ContainsPosition( _
            sAccountName, _
            sSymbol, _
            sCountry, _
            sExchange, _
            nSymbolType) Then
            'We have a live position, keep the trade plan around
            With moClient.OpenPositionCollection.Position( _
                sAccountName, _
                sSymbol, _
                sCountry, _
                sExchange, _
                nSymbolType)

                If .NumActive > 0 OrElse .NumPending > 0 Then
                    'We still have orders, lets leave any trade plan in the system alone.
                    Return False
                End If
            End With
        End If

        Return True
    End Function

    ''' <summary>
    ''' Joins the five key parts with semicolons, the symbol type as its enum name. For example,
    ''' account ACC1, symbol XYZ, country US, exchange EX and type Stock give
    ''' "ACC1;XYZ;US;EX;Stock".
    ''' </summary>
    Private Function TradeKey( _
        ByVal sAccountName As String, _
        ByVal sSymbol As String, _
        ByVal sCountry As String, _
        ByVal sExchange As String, _
        ByVal nSymbolType As enuSymbolType) As String
        Return sAccountName & ";" & _
                   sSymbol & ";" & _
                   sCountry & ";" & _
                   sExchange & ";" & _
                   nSymbolType.ToString
    End Function

End Class
