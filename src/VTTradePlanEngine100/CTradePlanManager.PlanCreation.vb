Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports DravoNo
Imports DravoNo.modLocalize
Imports VTUtility100
Imports VTUtility100.modUtilityMain
Imports EvveRen
Imports EvveRen.CLogUtils

Partial Public Class CTradePlanManager
    Implements DravoNo.ITradePlanManager
    Implements DravoNo.IOrderEventsNotify
    Implements DravoNo.IPositionEventsNotify
    Implements DravoNo.IOTDataNotify
    Implements DravoNo.IOTDataNotifyTicks
    Implements DravoNo.INSAnalyzeNotify

    Private mbCreatingTradePlan As Boolean
    Private mbCreatingTradePlanFromChart As Boolean
    Private mbCreatingTradePlanAuto As Boolean

    ''' <summary>
    ''' Loads this brokerage's active plans from the TradePlans table. Plans that fail
    ''' IsPlanViable lose their row, and inactive rows are purged afterward. Ticks are requested
    ''' for each restored plan, and the sync step runs last.
    ''' </summary>
    Public Sub InitTradeplans() Implements DravoNo.ITradePlanManager.InitTradeplans
        Dim sNativeInfo As String = String.Empty
        Dim nPC As Short
        Dim nPeriodicity As enuPeriodicity
        Dim nSymbolType As enuSymbolType
        Dim oOrder As IOrder
        Dim oPos As IPositionManager
        Dim stm As BinaryReader
        Dim rs As dao.Recordset
        Dim oTP As ITradePlan
        Dim sAcct As String
        Dim sSymbol As String
        Dim sCountry As String
        Dim sExchange As String
        Dim sError As String
        Dim sSQL As String
        Dim sSavedMajorTXT As String
        Dim TradePlanExchange As String

        Try
            sSavedMajorTXT = goProcess.ProcessMajor
            goProcess.ProcessMajor = TL("Initializing Trade Plans for '%1'", moClient.Name)

            moDataManager.AddNotify(Me)
            moDataManager.AddNotifyTicks(Me)

            'grab all the plans for this client
            sSQL = "Select [AccountName], [Symbol], [Country], [Exchange], [SymbolType],        " & _
                        "[Periodicity], [Compression], [TPExchange], [TradePlanData] From [TradePlans] Where " & _
                        "[TradePlans].[Brokerage] = '" & VTLoadSave100.modGeneral.SQLFixup(moClient.Name) & "' AND       " & _
                       "[TradePlans].[Active] = True"
            rs = moBrokerageDB.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenDynaset)

            Do While rs.EOF = False
                sAcct = CStr(rs.Fields("AccountName").Value)
                sSymbol = CStr(rs.Fields("Symbol").Value)
                sCountry = CStr(rs.Fields("Country").Value)
                sExchange = CStr(rs.Fields("Exchange").Value)
                nSymbolType = CType(rs.Fields("SymbolType").Value, DravoNo.enuSymbolType)

                nPeriodicity = CType(rs.Fields("Periodicity").Value, DravoNo.enuPeriodicity)
                nPC = CShort(rs.Fields("Compression").Value)
                TradePlanExchange = CStr(rs.Fields("TPExchange").Value)

                ' Per the log text, a plan with no matching position or open order is deleted
                ' rather than restored. Both collections are written out so the decision can
                ' be checked later.
                If IsPlanViable(sAcct, sSymbol, sCountry, sExchange, nSymbolType) = True Then
                    stm = CDBUtils.ReadBinaryData(rs.Fields("TradePlanData"))

                    If Not (stm Is Nothing) Then
                        oTP = New CTradePlan
                        oTP.FromBinary(sAcct, sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nPC, TradePlanExchange, mcolAllStops, moOTUtility, stm)
                        ' The reader is closed once FromBinary has read it. The plan is then
                        ' compiled and cached even if compiling fails; the user only sees a
                        ' message.
                        stm.Close()

                        'need to compile the VBA code to make sure its ok
                        If (CVBAUtils.CompilePlan(moOTUtility.Mode, oTP, sError) = False) Then
                            MsgBox(TL("A compiler error was encountered with your VBA Script: '%1'", sError), MsgBoxStyle.Information, TL("VBA Compiler Error"))
                        End If

                        'add to cache
                        moActiveCache.Add(sSymbol, sCountry, sExchange, nSymbolType, oTP)

                        'do requests for ticks
                        If (nSymbolType <> DravoNo.enuSymbolType.SYMBOL_BATS_ETFS) AndAlso (nSymbolType <> DravoNo.enuSymbolType.SYMBOL_NYSE_EURONEXT_ETFS) Then
                            moDataManager.NotifyTicks(sSymbol, sCountry, sExchange, nSymbolType, Me)
                        End If
                    End If
                Else
                    LogIt(String.Format("------------------------------------"), enuLogFrequency.LF_ALWAYS)
                    LogIt(String.Format("{0}, {1}: Trade Plan deleted as there is no existing position or open order!", sSymbol, sExchange), enuLogFrequency.LF_ALWAYS)
                    LogIt(String.Format("The current open positions are:"), enuLogFrequency.LF_ALWAYS)

                    For Each oPos In moClient.OpenPositionCollection.Positions
                        LogIt(String.Format("'{0}','{1}','{2}','{3}',{4}", oPos.AccountName, oPos.Symbol, oPos.Country, oPos.Exchange, oPos.SymbolType), enuLogFrequency.LF_ALWAYS)
                    Next
                    LogIt(String.Format("The current open orders are:"), enuLogFrequency.LF_ALWAYS)

                    For Each oOrder In moClient.OpenOrderCollection.Orders
                        LogIt(String.Format("'{0}','{1}','{2}','{3}',{4}", oOrder.AccountName, oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType), enuLogFrequency.LF_ALWAYS)
                    Next

                    LogIt(String.Format("------------------------------------"), enuLogFrequency.LF_ALWAYS)

                    ' Deleting a dynaset record leaves no current record, so the MoveNext
                    ' below must still run to reach the next row.
                    rs.Delete()
                End If

                rs.MoveNext()
            Loop

            rs.Close()

            'remove any INACTIVE trade plans
            sSQL = "Delete From [TradePlans] Where [Brokerage] = '" & VTLoadSave100.modGeneral.SQLFixup(moClient.Name) & "' AND       " & _
                            "[Active] = False"
            moBrokerageDB.Execute(sSQL)

            moAnalyzeManager.Notify(Me)

            SynchTradePlans()

            goProcess.ProcessMajor = sSavedMajorTXT
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            ' The filter runs before the stack unwinds, so it can capture native details at
            ' the throw point. An exception it rejects goes on to the caller instead of being
            ' logged here.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' ETF symbol types always use the eSignal interface. Every other type reads the default
    ''' interface from the brokerage INI, falling back to 1 when no value is stored.
    ''' </summary>
    Private Function CreateTradePlan(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal nOrderAction As DravoNo.IOrder.enuOrderAction, ByVal sProfile As String, ByVal bDragging As Boolean, ByVal bAllowAutoTrade As Boolean, ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.CreateTradePlan

        Dim nInterface As enuTradeInterface
        Dim oCIni As CIni

        mbCreatingTradePlan = True

        Try

            ' A calculated period needs NTB trading approval; without it no plan is created.
            If (oDP.Period.Calculated AndAlso (NTBTradingApproved() = False)) Then Return False

            If (oDP.SymbolType = DravoNo.enuSymbolType.SYMBOL_NYSE_EURONEXT_ETFS) Or (oDP.SymbolType = DravoNo.enuSymbolType.SYMBOL_BATS_ETFS) Then
                nInterface = enuTradeInterface.taESignal
            Else
                'make sure this isn't null. Or this will fail!
                oCIni = New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())

                'just setting this on our VTBrokerageWrapper from previous wrapper choice
                nInterface = CType(oCIni.LoadData("Brokerage Options", "Default Trade Interface", 1), enuTradeInterface)

                oCIni.Dispose()
            End If

            Return CreateTradePlanInternal(oDP, nEntryRec, dEntryPrice, nOrderAction, sProfile, bDragging, nInterface, bAllowAutoTrade, sError)
        Finally
            mbCreatingTradePlan = False
        End Try

    End Function

    ''' <summary>
    ''' Adds the order to the account's running plan for this symbol, or builds a one-order
    ''' custom plan when there is none. Either way the result is started through StartTradePlan.
    ''' </summary>
    Public Function AddOrderToTradePlan(ByVal oDP As CNSDPBase, ByVal oOrder As CTypePlaceOrderDetails) As Boolean Implements DravoNo.ITradePlanManager.AddOrderToTradePlan

        Dim nNextStep As Integer
        Dim sNativeInfo As String = String.Empty

        Try
            If moClient Is Nothing = True Then Return False

            Dim bLongSide As Boolean
            Dim fQuantityIn As Single
            Dim nStep As Integer
            Dim nLeg As Integer
            Dim oTPIn As ITradePlan
            Dim oTC As ITradeCondition
            Dim oTSCurrent As ITradeStep
            Dim oNextStep As ITradeStep
            Dim oOS As IOrderSupport
            Dim oTP As ITradePlan
            Dim oPlan As ITradePlanOrder = New CTradePlanOrder

            oPlan.OrderType = oOrder.nOrderType
            oPlan.OrderTIF = oOrder.nOrderTIF
            oPlan.OrderRoute = oOrder.sOrderRoute
            oPlan.OrderClass = 0
            oPlan.OrderAction = oOrder.nOrderAction
            oPlan.Quantity = oOrder.fQuantity
            oPlan.QuantityPercent = 100.0F
            oPlan.LimitOffset = oOrder.dLimitPrice
            oPlan.LimitOffsetUnit = IOrder.enuOffsetUnit.OU_POINTS
            oPlan.StopOffset = oOrder.dStopPrice
            oPlan.StopOffsetUnit = IOrder.enuOffsetUnit.OU_POINTS

            fQuantityIn = oOrder.fQuantity

            Dim sAcct As String = oOrder.sAccountName
            'does an active trade plan exist for this symbol? if so get it, update it!
            oTPIn = moActiveCache.GetPlan(sAcct, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)

            ' A plan is reused only if it is unfinished and belongs to the same account.
            ' Otherwise the else branch replaces it with a new plan.
            If (oTPIn Is Nothing = False) AndAlso (oTPIn.Completed = False) AndAlso (oTPIn.AccountName = sAcct) Then

                ' The new condition and step go onto this clone, and the clone is what gets
                ' started.
                oTP = oTPIn.Clone(mcolAllStops, moOTUtility)

                'need to figure out what % of the orig qty this is going to be
                If oTP.InitialQuantity <> 0.0F Then
                    'quantity has to be the same sign as the TradePlan!
                    oPlan.QuantityPercent = oPlan.Quantity / Math.Abs(oTP.InitialQuantity) * 100.0F
                End If

                'add to the current step!
                oTSCurrent = oTP.Steps(oTP.CurrentStep)

                oTC = New CTradeCondition
                oTC.VirtualType = ITradeCondition.enuVirtualType.TRIG_NONE
                oTC.ConditionType = ITradeCondition.enuConditionType.CONDITION_ORDERCOND

                'find the next empty step after the current step!
                For nStep = oTP.CurrentStep + 1 To oTP.Steps.Count - 1
                    oNextStep = oTP.Steps(nStep)

                    If oNextStep.Conditions.Count <= 0 Then
                        nNextStep = nStep
                        Exit For
                    End If
                Next

                'if nextstep is still zero that means NO empty step exists!
                If nNextStep <= 0 Then
                    'create a new empty step and set nNextStep
                    oNextStep = New CTradeStep

                    oTP.Steps.Add(oNextStep)

                    nNextStep = oTP.Steps.Count - 1
                End If

                ' The condition goes on the current step and points to the empty step. The
                ' order's plan is placed in the condition's order list.
                oTC.NextStep = nNextStep
                oTC.Orders().Add(oPlan)

                oTSCurrent.Conditions.Add(oTC)

                'need to find out the leadoffset by going through the plan
                oTP.IdentifyLegs()

                'need to look for a leg id that has an expected qty for this step
                nLeg = oTP.UnderlyerLegID

                ' LongSide follows the sign of the expected leg quantity at the new step. A
                ' zero expected quantity leaves LongSide as it was.
                If nLeg >= 0 Then
                    If Not oTP.GetExpectedLegQuantity(nLeg, nNextStep) = 0 Then

                        oTP.LongSide = (oTP.GetExpectedLegQuantity(nLeg, nNextStep) > 0.0F)

                    End If
                Else
                    'needs to look at all legs instead as plans are not necessarily always 
                    'connected to the underlyer!

                    'underlyer leg could not be found
                    If oTP.GetExpectedLegQuantity(oPlan.LegID, nNextStep) <> 0 Then

                        oTP.LongSide = (oTP.GetExpectedLegQuantity(oPlan.LegID, nNextStep) > 0.0F)

                    End If

                    'no underlyer!
                End If

            Else
                'remove from cache
                moActiveCache.Remove(sAcct, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)

                'lets set the global to our preferred order type here!
                mnAutomaticOrderType = oPlan.OrderType

                oOS = moClient.OrderSupport()

                ' Only buy and buy-to-cover give a long side; every other action, including
                ' sell and sell short, is treated as short.
                If (oPlan.OrderAction = IOrder.enuOrderAction.ORDACT_BUY) OrElse (oPlan.OrderAction = IOrder.enuOrderAction.ORDACT_BUY_TO_COVER) Then
                    bLongSide = True
                Else
                    bLongSide = False
                End If

                oTP = CreateCustomPlan(oOS, oDP, False, bLongSide)

                oTP.AccountName = sAcct
                oTP.InitialQuantity = fQuantityIn

                oTP.Symbol = oDP.Symbol
                oTP.Country = oDP.Country
                oTP.Exchange = oDP.Exchange
                oTP.SymbolType = oDP.SymbolType
                oTP.TPExchange = oDP.TradePeriod(oDP.Periodicity, oDP.Compression).Exchange

                oTP.Periodicity = oDP.Periodicity
                oTP.Compression = oDP.Compression

                ' This overwrites the first order of step 0's first condition, so the plan
                ' from CreateCustomPlan must have that slot. Otherwise the assignment throws
                ' and the catch logs it.
                oTP.Steps(0).Conditions(0).Orders()(0) = oPlan
            End If

            'hook up and compile plan:
            StartTradePlan(oTP, False, False)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds a custom template from the order details and submits it for the given entry bar.
    ''' </summary>
    Private Function CreateTradePlanFromChart(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal oOrder As CTypePlaceOrderDetails, ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.CreateTradePlanFromChart

        ' A second call made while one is still running is refused with a busy message.
        ' Finally clears the flag on every exit, including the early returns.
        If mbCreatingTradePlanFromChart = True Then
            sError = TL("Processing requests, please try again later.")
            Return False
        End If

        mbCreatingTradePlanFromChart = True

        Try

            Dim bApplyToPosition As Boolean

            ' The plan is applied to an existing position whenever the account already holds
            ' this symbol.
            bApplyToPosition = moClient.OpenPositionCollection.ContainsPosition(oOrder.sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)

            If PrepareTradePlanAuto(oDP, nEntryRec, oOrder.sAccountName, oOrder.nOrderAction, bApplyToPosition, sError) = False Then
                Return False
            End If

            Dim oTPT As ITradePlanTemplate = CreateCustomTradePlanTemplate(oDP, oOrder)

            If oTPT.Target = ITradePlanTemplate.enuTemplateTarget.TPT_OPTION Then

                Dim sErrStr As String

                'UpdateOptionsData requires that oDP.OptionData be valid and have symbol and country information
                If CTradePlanUtils.UpdateOptionsData(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, False, sErrStr) = False Then
                    sError = TL("Options data could not be updated for '%1' - %2. Please try again later.", oDP.Symbol, sErrStr)
                    Return False
                End If

                ' A missing option chain blocks the plan only in live mode; other modes
                ' continue without one.
                If (goGlobals.Mode = DravoNo.enuMode.omLIVE) AndAlso (oDP.OptionData.HasChain = False) Then
                    sError = TL("The given symbol '%1' does not have an option chain available, please try again later.", oDP.Symbol)
                    Return False
                End If
            End If

            If (SubmitTradePlanAuto(oDP, nEntryRec, dEntryPrice, sProfile, oTPT, oOrder.sAccountName, oOrder.nOrderAction, oOrder.fQuantity, bApplyToPosition, Not (mbOverrideStopRequirement), sError) = False) Then
                Return False
            End If
        Finally
            mbCreatingTradePlanFromChart = False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Same flow as the chart version, but the template is named by the caller or chosen by
    ''' DetermineTemplate from the default template and profile. Busy and reset handling match
    ''' the chart version.
    ''' </summary>
    Private Function CreateTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer _
                                 , ByVal dEntryPrice As Double _
                                 , ByVal sProfile As String _
                                 , ByVal sTemplate As String _
                                 , ByVal sAccountName As String _
                                 , ByVal nOrderAction As DravoNo.IOrder.enuOrderAction _
                                 , ByVal fQuantity As Single _
                                 , ByVal bApplyToPosition As Boolean _
                                 , ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.CreateTradePlanAuto

        If mbCreatingTradePlanAuto = True Then
            sError = TL("Processing requests, please try again later.")
            Return False
        End If

        mbCreatingTradePlanAuto = True

        Try

            If PrepareTradePlanAuto(oDP, nEntryRec, sAccountName, nOrderAction, bApplyToPosition, sError) = False Then
                Return False
            End If

            Dim oTPT As ITradePlanTemplate

            'user given template?
            If (sTemplate Is Nothing = False) AndAlso (sTemplate.Length > 0) Then
                oTPT = TradePlanTemplate(sTemplate)

                If oTPT Is Nothing Then
                    sError = TL("Could not find trade plan template '%1'", sTemplate)
                    Return False
                End If
            Else
                'no template given determine it on our own is applicable!
                oTPT = DetermineTemplate(msDefaultTemplate, sProfile, oDP)
            End If

            If oTPT.Target = ITradePlanTemplate.enuTemplateTarget.TPT_OPTION Then
                Dim sErrStr As String

                'UpdateOptionsData requires that oDP.OptionData be valid and have symbol and country information
                If CTradePlanUtils.UpdateOptionsData(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, False, sErrStr) = False Then
                    sError = TL("Options data could not be updated for '%1' - %2. Please try again later.", oDP.Symbol, sErrStr)
                    Return False
                End If

                If (goGlobals.Mode = DravoNo.enuMode.omLIVE) AndAlso (oDP.OptionData.HasChain = False) Then
                    sError = TL("The given symbol '%1' does not have an option chain available, please try again later.", oDP.Symbol)
                    Return False
                End If
            End If

            If (SubmitTradePlanAuto(oDP, nEntryRec, dEntryPrice, sProfile, oTPT, sAccountName, nOrderAction, fQuantity, bApplyToPosition, Not (mbOverrideStopRequirement), sError) = False) Then
                Return False
            End If
        Finally
            mbCreatingTradePlanAuto = False
        End Try

        Return True
    End Function

#Region "Automatic Trade Plan Creation Extensions"

    ''' <summary>
    ''' Attempts to create a TradePlan completely by itself.
    ''' </summary>
    Private Function CreateTradePlanAutoEx(sProfile As String, sTemplate As String, sSymbol As String, sCountry As String, sAccountName As String, nOrderAction As DravoNo.IOrder.enuOrderAction, fQuantity As Single, ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.CreateTradePlanAutoEx

        'this function will try to figure out everything it needs to try and make a trade plan

        Dim dtEntryDate As Date
        Dim dEntryPrice As Double
        Dim nPC As Short
        Dim nEntryRec As Integer
        Dim sb As enuPeriodicity
        Dim tSI As INSSymbol

        'first: get the symbol type
        moOTUtility.GetSymbolInfo(sSymbol, sCountry, tSI)

        If tSI Is Nothing = False Then

            LogIt(String.Format("{0}, {1}: CreateTradePlanAutoEx function called.", tSI.Symbol, tSI.Exchange), enuLogFrequency.LF_ALWAYS)

            ' The entry uses the current periodicity and compression, taking its record and
            ' price from the last bar.
            moOTUtility.GetCurrentPC(sb, nPC)
            Dim oDP As CNSDPBase = moDataManager.GetDP(tSI.Symbol, tSI.Country, tSI.Exchange, tSI.SymbolType, sb, nPC)
            'this will return an undeleted DP or null/nothing or a deleted DP
            If oDP Is Nothing = False AndAlso oDP.NumRec > 0 Then
                'once we have the DP lets get the last barinfo
                moDataManager.GetLastBarInfo(oDP, False, nEntryRec, dtEntryDate, dEntryPrice)

                'now make a trade plan!
                Return CreateTradePlanAuto(oDP, nEntryRec, dEntryPrice, sProfile, sTemplate, sAccountName, nOrderAction, fQuantity, False, sError)
            Else
                sError = TL("Data could not be loaded for the symbol '%1'", sSymbol)
            End If

        Else
            sError = TL("The symbol object could not be loaded for '%1'", sSymbol)
        End If

        Return False

    End Function

#End Region

    ''' <summary>
    ''' Creates a trade plan from the given template (or one determined from the profile), validates it against the
    ''' client's order support and starts it for the given symbol and account.
    ''' </summary>
    Private Function CreateTradePlanFromFulcrum(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As DravoNo.IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bEdit As Boolean, ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.CreateTradePlanFromFulcrum

        Dim nActionArray() As DravoNo.IOrder.enuOrderAction = Nothing
        Dim nTIFArray() As DravoNo.IOrder.enuTimeInForce = Nothing
        Dim sRouteArray() As String = Nothing
        Dim bOrderTypeFlag As Boolean
        Dim bInvalidMethodOrTrigger As Boolean
        Dim dbLastPrice As Double
        Dim nValidateError As ITradePlan.enuValidationError
        Dim oTC As ITradeCondition
        Dim oRSupport As DravoNo.IOrderSupport
        Dim oTP2 As DravoNo.ITradePlan
        Dim oExistPos As DravoNo.IPositionManager
        Dim oINSSymbol As DravoNo.INSSymbol = Nothing
        Dim oTPTemplate As DravoNo.ITradePlanTemplate
        Dim oOrder As DravoNo.ITradePlanOrder
        Dim oTP As DravoNo.ITradePlan
        Dim oStep As DravoNo.ITradeStep

        If mbDisposing Then

            sError = TL("OT is exiting cannot start a plan.")

        ElseIf oDP Is Nothing OrElse oDP.NumRec <= 0 Then

            sError = TL("Data could not be loaded for the symbol.")

            'in order for this function to work you need an entry date and price
        ElseIf oDP.SymbolType <> DravoNo.enuSymbolType.SYMBOL_STOCK AndAlso
               oDP.SymbolType <> DravoNo.enuSymbolType.SYMBOL_FUTURE AndAlso
               oDP.SymbolType <> DravoNo.enuSymbolType.SYMBOL_FX AndAlso
               oDP.SymbolType <> DravoNo.enuSymbolType.SYMBOL_INDEXOPTION AndAlso
               oDP.SymbolType <> DravoNo.enuSymbolType.SYMBOL_MUTUALFUND Then
            'ok fulcrum driven strats can only start off as stocks, futures, forex, index options, or mutual funds. No
            'other asset classes have been tested here.

            sError = TL("Trading any security other than a Stock, Future, Forex, Index Option, or Mutual Fund symbol with Fulcrums is not allowed.")

            Return False
        ElseIf nOrderAction <> IOrder.enuOrderAction.ORDACT_BUY And
               nOrderAction <> IOrder.enuOrderAction.ORDACT_SELL_SHORT Then
            'ok trade plan must START OFF with a BUY or SELL_SHORT. Otherwise, why start it?

            sError = TL("TradePlan does not start with a Buy or Sell Short order action.")

        ElseIf nEntryRec <= 0 Or nEntryRec >= oDP.NumRec Then
            'ok an action was given and date was given but the date calculates to an invalid record!

            sError = TL("Entry record given (%1) is invalid as it either exceeds the number of records or is a negative number.", nEntryRec)

            Return False
        ElseIf dEntryPrice <= 0.0# Then
            'if the entry price is BAD we can't enter data into a system or defined indicator. Also entry price should be positive!

            sError = TL("Last price given (%1) is invalid as it is a at (0) or is a negative number.", dEntryPrice)

            Return False
        Else

            LogIt(String.Format("{0}, {1}: CreateTradePlanFromFulcrum function called.", oDP.Symbol, oDP.Exchange), enuLogFrequency.LF_ALWAYS)

            oRSupport = moClient.OrderSupport()

            'does a position (closed or open) for this symbol exist for this account? If so bail out we don't want to do this here!
            If moClient.OpenPositionCollection.ContainsPosition(sAccountName _
                                                                , oDP.Symbol _
                                                                , oDP.Country _
                                                                , oDP.Exchange _
                                                                , oDP.SymbolType) Then

                oExistPos = moClient.OpenPositionCollection.Position(sAccountName _
                                                                     , oDP.Symbol _
                                                                     , oDP.Country _
                                                                     , oDP.Exchange _
                                                                     , oDP.SymbolType)

                ' A position with no active and no pending entries does not block a new plan.
                If oExistPos.NumActive > 0 OrElse oExistPos.NumPending > 0 Then

                    sError = TL("An open position exists for symbol '%1'.  Close the position first!", oDP.Symbol)

                    Return False
                End If
            End If

            'does an active trade plan exist for this symbol? if so that needs to be CLOSED FIRST!
            If HasActiveTradePlan(sAccountName _
                                  , oDP.Symbol _
                                  , oDP.Country _
                                  , oDP.Exchange _
                                  , oDP.SymbolType) Then

                sError = TL("An active plan already exists for symbol '%1'." & vbNewLine & _
                            "Also ensure you are not editing a plan for this symbol.", oDP.Symbol)

                Return False
            End If

            'remove from cache
            moActiveCache.Remove(sAccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)

            LogIt(String.Format("{0}, {1}: CreateTradePlanFromFulcrum loading template.", oDP.Symbol, oDP.Exchange), enuLogFrequency.LF_ALWAYS)

            'user given template?
            If (sTemplate Is Nothing = False) AndAlso (sTemplate.Length > 0) Then
                oTPTemplate = TradePlanTemplate(sTemplate)

                If oTPTemplate Is Nothing Then
                    sError = TL("Could not find trade plan template '%1'", sTemplate)
                    Return False
                End If
            Else
                'no template given determine it on our own is applicable!
                oTPTemplate = DetermineTemplate(msDefaultTemplate, sProfile, oDP)
            End If

            ' By this point the action is either BUY or SELL_SHORT, so anything other than BUY
            ' takes the short plan.
            If nOrderAction = IOrder.enuOrderAction.ORDACT_BUY Then
                oTP = oTPTemplate.LongPlan
            Else
                oTP = oTPTemplate.ShortPlan
            End If

            moOTUtility.GetSymbolInfo(oDP.Symbol, oDP.Country, oINSSymbol)

            If oINSSymbol Is Nothing Then
                sError = TL("The symbol object could not be loaded for '%1'", oDP.Symbol)

                Return False
            End If

            LogIt(String.Format("{0}, {1}: CreateTradePlanFromFulcrum trade plan loaded (Template: {2}.", oDP.Symbol, oDP.Exchange, oTP.TradePlanBase), enuLogFrequency.LF_ALWAYS)

            SetupTradePlan(oTP, oINSSymbol, oDP, sProfile, False, IOrder.enuOrderType.ORD_NONE, dEntryPrice, "")

            ' A zero quantity keeps the template's quantity; otherwise only its absolute value
            ' is stored here.
            If fQuantity <> 0.0F Then
                oTP.InitialQuantity = Math.Abs(fQuantity)

                LogIt(String.Format("{0}, {1}: CreateTradePlanFromFulcrum TradePlan quantity set (Quantity: {2}).", oDP.Symbol, oDP.Exchange, oTP.InitialQuantity), enuLogFrequency.LF_ALWAYS)
            End If

            ' The entry price is rounded to the symbol's tick size before it is used as a
            ' simulated stop price.
            dbLastPrice = COrderUtils.RoundPrice(dEntryPrice, oDP.TickSize)

            oTP2 = oTP.Clone(mcolAllStops, moOTUtility)

            'need to clear out INVALID order types and drop invalid order types
            If oTP2.Validate(oRSupport, bInvalidMethodOrTrigger, nValidateError, sError) = False Then Return False

            'does the given TP meet this client's base requirements! (LIVE CHECKS)
            If (moClient.ValidateTradePlan(oTP, sError) = False) Then Return False

            'does the given TP meet the order type requirements! (SLANTED CHECKS!)
            If (oTP2.ValidateForExecution(oRSupport, oDP, moOTUtility.IndicatorLib, moOTUtility.Mode, True, nValidateError, sError) = False) Then Return False

            LogIt(String.Format("{0}, {1}: CreateTradePlanFromFulcrum TradePlan validated.", oDP.Symbol, oDP.Exchange), enuLogFrequency.LF_ALWAYS)

            'need to clear out INVALID order types and drop invalid order types
            For Each oStep In oTP.Steps

                For Each oTC In oStep.Conditions

                    For Each oOrder In oTC.Orders

                        If oOrder.OrderType <> IOrder.enuOrderType.ORD_NONE Then
                            oRSupport.GetOrderTypeSupport(oTP.SymbolType, oOrder.OrderType, nActionArray, sRouteArray, nTIFArray, bOrderTypeFlag)

                            'not supported, reset to something that is acceptable
                            If (sRouteArray Is Nothing) OrElse Array.IndexOf(sRouteArray, oOrder.OrderRoute) < 0 Then
                                oOrder.OrderRoute = COrderUtils.DefaultRoute
                            End If
                        End If

                    Next

                Next

            Next

            ' This applies only when step 0 has exactly one order-line condition carrying
            ' exactly one order. Any other shape is left unchanged.
            If moOTUtility.SimMode = True Then
                'if this is a sim trade and we are stopped out in a loop plan then we need to switch out the stop order type for
                'any loop plan Protective Stop (only works in SimTrades)
                oStep = oTP.Steps(0)

                'make sure this has 1 condition
                If oStep.Conditions.Count = 1 Then
                    'make sure its an Order Line Condition
                    oTC = oStep.Conditions(0)

                    If (oTC.ConditionType = ITradeCondition.enuConditionType.CONDITION_ORDERCOND) AndAlso _
                        (oTC.Orders.Count = 1) Then

                        'make sure that this conditions order can trigger a Stop Order!
                        oOrder = oTC.Orders(0)

                        'make sure this is a Loop Stop Order
                        If oOrder.OrderType = IOrder.enuOrderType.ORD_FORCESTOP Then
                            oOrder.OrderType = IOrder.enuOrderType.ORD_STOP
                        End If

                        If oOrder.OrderType = IOrder.enuOrderType.ORD_STOP Then
                            'set the stop price to the running last price (simulating the stop placement)
                            oOrder.StopOffset = dbLastPrice
                        End If

                    End If
                End If
            End If

            'as we are using add order to trade plan we need to set the run-time information!
            oTP.AccountName = sAccountName
            If fQuantity <> 0.0F Then oTP.InitialQuantity = Math.Abs(fQuantity)
            oTP.Symbol = oDP.Symbol
            oTP.Country = oDP.Country
            oTP.Exchange = oDP.Exchange
            oTP.SymbolType = oDP.SymbolType
            oTP.Periodicity = oDP.Periodicity
            oTP.Compression = oDP.Compression

            'hook up and compile plan:
            StartTradePlan(oTP, False, False)

            LogIt(String.Format("{0}, {1}: CreateTradePlanAuto TradePlan started.", oDP.Symbol, oDP.Exchange), enuLogFrequency.LF_ALWAYS)

            Return True
        End If

        Return False
    End Function

End Class
