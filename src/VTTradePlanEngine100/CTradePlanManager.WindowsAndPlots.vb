' Opens and manages the trade-plan manager's tool windows and per-chart plan plots. It can append
' an option chain to a CSV file, open the option chain, option finder, quick trade and trade
' throttle windows, and convert option-spread orders between their template and live forms. It
' also picks the best option plan from option-finder results. Plot managers are kept in
' mcolTradePlanPlots under a chart ID: ChartPlot creates and initializes them, the drawing and
' mouse methods find them through Item and do nothing when none exists, and DestroyPlot drops
' them. ShowOptionFinder and UpdateOptionFinder can call each other, and a static flag in
' ShowOptionFinder stops a nested call from running its checks a second time.
Option Strict Off
Option Explicit On
Imports DravoNo
Imports DravoNo.modOTError
Imports DravoNo.modConstants
Imports VTUtility100.modUtility
Imports EvveRen.modBrokerageUIUtils
Imports VTBrokerageUI100.CfrmTradePlanCancelReplace
Imports VTBrokerageUI100.CfrmGrid
Imports VTBrokerageUI100.CPlanOrderDetails
Imports VTBrokerageUI100.CfrmTimeConditionCriteria
Imports DravoNo.CTrendSpotterSetup
Imports DravoNo.CTradeThrottleTemplate
Imports System.ComponentModel
Imports VTUtility100.modUtilityMain
Imports DravoNo.CrayTradeThrottle
Imports DravoNo.CProfile
Imports DravoNo.CSession
Imports DravoNo.modLocalize
Imports System.Threading
Imports DravoNo.COption
Imports DravoNo.CIndexOptions
Imports DravoNo.CEtfCloseOnlyDirectory
Imports System.Runtime.InteropServices

Imports System.IO

Partial Public Class CTradePlanManager
    Implements ITradePlanManager, IOrderEventsNotify, _
               IPositionEventsNotify, _
               IOTDataNotify, IOTDataNotifyTicks, INSAnalyzeNotify

#Region "Members"

    'This SortedList will store trade ID's for the symbols in our watch lists
    'The Trade ID's do however represent a MultiSWTradeState enumeration, so the objects
    'from this collection cannot be passed the trade manager to create the trade all by
    'themselves.  But, since we have our trade ID, we can reply on reading instructions
    'to create the trade (pre-fix and post-fix data)

#End Region 'Members

#Region "Methods"

    ''' <summary>
    ''' Runs when the template manager form is disposed and puts a new, unshown frmTemplateManager
    ''' into moTemplateManagerCopy. Exceptions that pass the FilterNativeException filter are logged
    ''' together with the native information the filter writes into sEH.
    ''' </summary>
    Private Sub moTemplateManager_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTemplateManager.Disposed
        Const sPROC As String = "moTemplateManager_Disposed"
        Dim sEH As String = ""
        Try
            moTemplateManagerCopy = New frmTemplateManager()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sEH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, True)
        End Try
    End Sub
#Region "Public Interface"

#Region "Trade Plan Manager"

    ''' <summary>
    ''' Appends one block per call to the file at sPath, which File.AppendText creates if it is
    ''' missing. Each block is a header line, then one row per contract of the chain returned for
    ''' True, a blank line, and one row per contract of the chain returned for False. dDate must be
    ''' a key in both chains, because the SortedList indexer throws for an absent key.
    ''' </summary>
    Public Sub DumpOptionChain(ByVal oDP As COTDPBase, ByVal sPath As String, ByVal dDate As DateTime) Implements ITradePlanManager.DumpOptionChain
        Const sPROC As String = "DumpOptionChain"
        Dim sEH As String = ""

        Try


            'add code to get last option data
            Dim sMsg As String
            ' The option data is refreshed first, but a failed refresh only shows its message
            ' (when there is one) and the dump still goes ahead with whatever data oDP already
            ' holds.
            If Not CTradePlanUtils.UpdateOptionsData(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, True, sMsg) Then
                If sMsg <> String.Empty Then
                    MessageBox.Show(oDP.Symbol & " - update option chain error: " & sMsg)
                End If
            End If

            Dim l As Single
            Dim dOpt As IOptionContract
            Dim dMid As Single
            ' Both chains are grouped by expiration date and fetched with no upper date limit. The
            ' rows written for each chain come from the single entry stored under dDate.
            Dim dicOptChain As SortedList(Of Date, IOptionContract()) = oDP.OptionData.GetSortedChainGroupedByDate(True, DateTime.MaxValue)
            Dim pdicOptChain As SortedList(Of Date, IOptionContract()) = oDP.OptionData.GetSortedChainGroupedByDate(False, DateTime.MaxValue)
            ' The Using block closes the writer even when a row throws part way, so the rows
            ' already written stay in the file.
            Using oSW As StreamWriter = File.AppendText(sPath)
                With oSW
                    .WriteLine(
                        "Symbol, Last, Option, OptDirection, Strike, Expiration, Last, Bid, Ask, Mid, TheoLast, Error, ErrorPerc, WithinBidAsk, OpenInterest, OptVolume, IV")

                    ' For each contract, the TheoLast column is the contract's HistClose on the
                    ' last bar of oDP, and Mid is the average of bid and ask. For example, with
                    ' bid 1.00, ask 1.20 and HistClose 1.21, Mid is 1.10, Error is about 0.11,
                    ' ErrorPerc is 10.0% and WithinBidAsk is False.
                    For Each dOpt In dicOptChain(dDate)
                        l = dOpt.HistClose(oDP, oDP.NumRec - 1)
                        dMid = (dOpt.Bid + dOpt.Ask)/2


                        ' The fields are joined with ", " in header order, and the Boolean
                        ' WithinBidAsk test is written as the text True or False. CALL or PUT is
                        ' chosen per contract from Contract.Call rather than from the chain being
                        ' walked.
                        .WriteLine((oDP.Symbol & ", " & oDP.Close(oDP.NumRec - 1) & ", " & dOpt.Contract.Symbol & ", " _
                                    & TIIf(dOpt.Contract.Call, "CALL", "PUT") _
                                    & ", " & dOpt.Contract.StrikePrice & ", " & dOpt.Contract.ExpirationDate & ", " _
                                    & dOpt.Last _
                                    & ", " & dOpt.Bid _
                                    & ", " & dOpt.Ask _
                                    & ", " & dMid _
                                    & ", " & l _
                                    & ", " & l - dMid _
                                    & ", " & Format((l - dMid)/dMid, "0.0%") _
                                    & ", " & (l >= dOpt.Bid AndAlso l <= dOpt.Ask) _
                                    & ", " & dOpt.OpenInterest _
                                    & ", " & dOpt.Volume _
                                    & ", " & dOpt.IV))
                    Next

                    ' The empty line marks where the first chain ends and the second begins within
                    ' the block.
                    .WriteLine("")

                    ' Builds the second chain's rows with the same formulas and column order as
                    ' the first loop.
                    For Each dOpt In pdicOptChain(dDate)
                        l = dOpt.HistClose(oDP, oDP.NumRec - 1)
                        dMid = (dOpt.Bid + dOpt.Ask)/2


                        .WriteLine((oDP.Symbol & ", " & oDP.Close(oDP.NumRec - 1) & ", " & dOpt.Contract.Symbol & ", " _
                                    & TIIf(dOpt.Contract.Call, "CALL", "PUT") _
                                    & ", " & dOpt.Contract.StrikePrice & ", " & dOpt.Contract.ExpirationDate & ", " _
                                    & dOpt.Last _
                                    & ", " & dOpt.Bid _
                                    & ", " & dOpt.Ask _
                                    & ", " & dMid _
                                    & ", " & l _
                                    & ", " & l - dMid _
                                    & ", " & Format((l - dMid)/dMid, "0.0%") _
                                    & ", " & (l >= dOpt.Bid AndAlso l <= dOpt.Ask) _
                                    & ", " & dOpt.OpenInterest _
                                    & ", " & dOpt.Volume _
                                    & ", " & dOpt.IV))
                    Next
                End With
            End Using

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sEH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens an option chain window positioned against the current main window details and built on
    ''' the last bar of oDp. oWindowInfo is set to the form only when Initialize succeeds; otherwise
    ''' it keeps whatever value the caller passed in.
    ''' </summary>
    Public Sub ShowOptionChain(ByVal oDp As COTDPBase, ByVal bAddOptionToSelectedGroup As Boolean, ByVal sGroup As String, ByVal sName As String, ByRef oWindowInfo As IWindowInfo) Implements ITradePlanManager.ShowOptionChain
        Const sPROC As String = "ShowOptionChain"
        Dim sEH As String = ""
        Try
            Dim oForm As frmOptionChain = New frmOptionChain

            Dim oCurrentWindowInfo As IWindowInfo = Nothing
            moOTUtility.MainWindowDetails(oCurrentWindowInfo)

            If oForm.Initialize(oDp, oDp.NumRec - 1, False, bAddOptionToSelectedGroup, sGroup, sName, oCurrentWindowInfo) Then

                oForm.Show()
                oForm.BringToFront()
                oWindowInfo = oForm


            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sEH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the chart and broker state before opening or retargeting the option finder for oDP.
    ''' Every refusal after the empty-data checks deletes the chart's graph oGraph, shows a message
    ''' and returns False. The static flag makes any nested call return False until the outer call's
    ''' Finally clears it. The two empty-data checks run before the flag is set, so they leave it
    ''' untouched.
    ''' </summary>
    Private Function ShowOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean Implements ITradePlanManager.ShowOptionFinder
        Const PROC As String = "ShowOptionFinder"

        Static mbShowOptionFinder As Boolean
        Dim sEH As String = ""
        Dim nSubRecIndex As Integer
        Dim nSubRecIndex1 As Integer
        Dim bResult As Boolean


        If oDP Is Nothing Then Return False
        If oDP.NumRec <= 0 Then Return False


        If mbShowOptionFinder = True Then
            Return False
        Else
            mbShowOptionFinder = True
        End If
        Try

            ' Any open quick trade session is closed first. ShowQuickTrade does the reverse and
            ' closes the trade manager session, so these two tools are not left open together.
            If moTradeQuick IsNot Nothing Then moTradeQuick_SessionClosed()


            ' Charts whose period is calculated, which the message calls non-time based, are
            ' refused before any broker check.
            If oDP.Period.Calculated Then
                moOTUtility.DeleteGraph(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
                MsgBox(TL("Trading options off non-time based charts is not supported at this time."), MsgBoxStyle.Information, TL("Option Finder Error"))
                Return False
            End If

            ' Both a client and a default account are needed, and the broker's order support has
            ' to accept the option symbol type.
            If moClient IsNot Nothing AndAlso moClient.DefaultAccount IsNot Nothing Then
                Dim oOS As IOrderSupport = moClient.OrderSupport
                If oOS.SymbolTypeSupported(enuSymbolType.stOption) = False Then
                    moOTUtility.DeleteGraph(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
                    MsgBox(TL("The current broker you are connected to does not support options."), MsgBoxStyle.Information, TL("Option Finder Error"))
                    Return False
                End If

            Else
                moOTUtility.DeleteGraph(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
                MsgBox(TL("No broker is connected, you cannot use option finder without connection to a broker."), MsgBoxStyle.Information, TL("Option Finder Error"))
                Return False
            End If

            ' The active-plan test uses the default account's name, which the check above has
            ' already found to exist.
            If Me.HasActiveTradePlan(moClient.DefaultAccount.AccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType) Then

                moOTUtility.DeleteGraph(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
                MsgBox(TL("You cannot use the Option Target Tool when an active Trade Plan is in place."), MsgBoxStyle.Information, TL("Option Finder Error"))
                Return False
            End If

            ' Reuse path: an unsubmitted trade manager already showing the option finder for the
            ' same symbol and period keeps its window. It only loses its old graph and is pointed
            ' at oGraph.
            If oDP.SupportsOptions Then
                If moTradeManager IsNot Nothing Then
                    If moTradeManager.PlanSubmitted = False Then
                        If moTradeManager.OnOptionFinder Then
                            If moTradeManager.ctlOptionFinder.SymbolPCMatch(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression) Then
                                If moTradeManager.ctlOptionFinder.Graph IsNot Nothing Then

                                    ' UpdatingGraph is raised around the delete and cleared in a
                                    ' Finally, so the flag cannot stay set if DeleteGraph throws.
                                    moTradeManager.ctlOptionFinder.UpdatingGraph = True
                                    Try
                                        moOTUtility.DeleteGraph(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, moTradeManager.ctlOptionFinder.Graph)
                                    Finally
                                        moTradeManager.ctlOptionFinder.UpdatingGraph = False
                                    End Try


                                End If
                                ' In this state UpdateOptionFinder meets its own conditions and
                                ' returns True without calling back here. The finder then runs at
                                ' once only if AutoRun is set, using its stored direction.
                                If UpdateOptionFinder(oDP, oGraph) Then
                                    If moTradeManager.ctlOptionFinder.AutoRun Then moTradeManager.ctlOptionFinder.RunFinder(True, moTradeManager.ctlOptionFinder.Direction)
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
                ' Any other optionable case opens a new finder with an empty first argument, 100,
                ' True and both directions.
                LaunchOptionFinder(oDP, oGraph, "", 100, True, IOptionFinderSettings.enuOptionFinderDirection.Both)
            Else
                moOTUtility.DeleteGraph(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
                MsgBox(TL("You cannot use Option Finder on a non-optionable symbol."), MsgBoxStyle.Information, TL("Option Finder Error"))
                Return False
            End If


            ' Reached after LaunchOptionFinder; the launch result is not examined, so this path
            ' always reports True.
            Return True

        Finally
            mbShowOptionFinder = False
        End Try

    End Function


    ''' <summary>
    ''' Does nothing if a quick trade window is already set, if there is no client, or if the client
    ''' is disconnected. The window is taken from moTradeQuickCopy rather than created here.
    ''' sAccount stays Nothing when there is no default account.
    ''' </summary>
    Private Sub ShowQuickTrade(ByVal oDP As CNSDPBase) Implements ITradePlanManager.ShowQuickTrade
        Const PROC As String = "ShowQuickTrade"

        Dim sEH As String = ""
        Dim sAccount As String

        If moTradeQuick IsNot Nothing Then Exit Sub

        If moClient IsNot Nothing Then
            If moClient.Connected = False Then Exit Sub

            If moTradeManager IsNot Nothing Then
                moTradeManager_SessionClosed()
            End If


            Dim oOS As IOrderSupport = moClient.OrderSupport

            Dim oAccount As IAccount = moClient.DefaultAccount
            If oAccount IsNot Nothing Then sAccount = oAccount.AccountName

            moTradeQuick = moTradeQuickCopy
            moTradeQuick.Initialize(Me.moOTUtility, oOS, sAccount, Me.mcolAllStops)
            moTradeQuick.Show()

        End If

    End Sub

    ''' <summary>
    ''' Pushes the last bar's close price into the open quick trade window as a market order with no
    ''' action. The account is whichever item is selected in the window's account list. Nothing
    ''' happens when no window is open or oDP is Nothing or empty.
    ''' </summary>
    Private Sub UpdateQuickTrade(ByVal oDP As CNSDPBase) Implements ITradePlanManager.UpdateQuickTrade
        Const PROC As String = "UpdateQuickTrade"

        Dim sEH As String = ""
        Dim oOrder As IOrder
        Dim oOrderSupport As IOrderSupport
        Dim nRec As Integer
        Dim fPrice As Single
        Dim sAccount As String
        Dim eOrderType As IOrder.enuOrderType

        Dim bSuccess As Boolean
        If moTradeQuick Is Nothing Then Exit Sub

        If oDP IsNot Nothing Then
            If oDP.NumRec <= 0 Then Exit Sub
            ' The bar index comes from CTradePlanUtils.GetLastRec rather than NumRec - 1, and the
            ' price is that bar's close.
            nRec = CTradePlanUtils.GetLastRec(oDP)
            fPrice = oDP.Close(nRec)
            UpdateQuickTradeInternal(oDP, nRec, fPrice, IOrder.enuOrderAction.oaNone, moOTUtility.ProfileName, False, IOrder.enuOrderType.otMarket, False, moTradeQuick.cmbAccounts.SelectedItem.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Always writes an opened line to the throttle log, even when the form already exists. A
    ''' hidden but undisposed form, such as one left by CloseTradeThrottle, is shown again. A
    ''' disposed form cannot be shown again, so a new one is built and initialized with the data
    ''' manager. In every case the form is brought to the front and its status and positions are
    ''' refreshed.
    ''' </summary>
    Private Sub ShowTradeThrottle() Implements ITradePlanManager.ShowTradeThrottle
        Const PROC As String = "ShowTradeThrottle"
        'This procedure just shows the Trade Throttle tool

        Dim bFormCreate As Boolean
        Dim sEH As String = ""

        LogTradeThrottle("--- Trade throttle is Opened", True, TRADE_THROTTLE_LOG)

        If moTradeThrottle Is Nothing Then
            bFormCreate = True
        Else
            ' When the old form is disposed it is closed and then replaced by the new instance
            ' below.
            bFormCreate = moTradeThrottle.IsDisposed
            If bFormCreate Then
                moTradeThrottle.Close()
            Else
                moTradeThrottle.Show()
            End If
        End If

        If bFormCreate Then
            moTradeThrottle = New frmTradeThrottle
            moTradeThrottle.Initialize(Me.moDataManager)
            moTradeThrottle.Show()
        End If

        moTradeThrottle.BringToFront()

        'Update the UI to reflect the throttle settings
        moTradeThrottle.mbThrottleUpdateUI = True
        ' The flag set just above is raised before this call, so UpdateThrottleStatus also
        ' refreshes the throttle's UI.
        UpdateThrottleStatus()

        'The following will compare the positions as reported in Auto Trade to the positions in VTTT
        ObtainCurrentThrottlePositions(False, False)

    End Sub


    ''' <summary>
    ''' Hides the throttle form instead of disposing it, which lets ShowTradeThrottle show the same
    ''' instance again. bWarn is stored inverted as mbDontWarnOnClose, and the closed line is logged
    ''' only when bWarn is False.
    ''' </summary>
    Private Sub CloseTradeThrottle(ByVal bWarn As Boolean) Implements ITradePlanManager.CloseTradeThrottle
        Const PROC As String = "CloseTradeThrottle"

        Dim sEH As String = ""

        If moTradeThrottle Is Nothing Then Exit Sub


        ' The form reads this flag; False here means bWarn was True.
        moTradeThrottle.mbDontWarnOnClose = Not bWarn

        moTradeThrottle.Hide()

        'We need to force a refresh of the Main Window so that
        'people watching plotted lines on the Trade Throttle tool
        'can clearly see the lines go away.  Else, the lines
        'persist on the Main Window.
        goMainWindow.Refresh()

        If bWarn = False Then LogTradeThrottle("--- Trade throttle is closed" & vbCrLf, True, TRADE_THROTTLE_LOG)
    End Sub

    Private Sub RefreshTradeThrottle() Implements ITradePlanManager.RefreshTradeThrottle
        'This procedure is called on a 1 second timer.
        'It just refreshes the clock on the Trade Throttle tool
        'The Trade Throttle does all of its own stuff on a once per minute timer.

        If moTradeThrottle Is Nothing Then Exit Sub
        ' A hidden form, which is the state CloseTradeThrottle leaves it in, gets no clock or
        ' position refresh.
        If moTradeThrottle.Visible = False Then Exit Sub

        'The following will do nothing unless we are showing the Trade Throttle tool
        UpdateThrottleStatus()
        ' Runs the same position comparison that ShowTradeThrottle runs, with the same False,
        ' False arguments, on every tick while the form is visible.
        ObtainCurrentThrottlePositions(False, False)
    End Sub

    ''' <summary>
    ''' If an unsubmitted trade manager is showing the option finder, it is brought forward and
    ''' pointed at oGraph without any checks. Otherwise the request goes through ShowOptionFinder's
    ''' full checks. A call from inside ShowOptionFinder that reaches that fallback gets False from
    ''' its guard flag.
    ''' </summary>
    Private Function UpdateOptionFinder(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean Implements ITradePlanManager.UpdateOptionFinder

        If moTradeManager IsNot Nothing Then
            If moTradeManager.PlanSubmitted = False Then
                If moTradeManager.OnOptionFinder Then
                    moTradeManager.BringToFront()
                    moTradeManager.ctlOptionFinder.Graph = oGraph
                    Return True
                End If
            End If
        End If
        Return ShowOptionFinder(oDP, oGraph)
    End Function
    ''' <summary>
    ''' InitTrades runs before the read so the collection is filled first. The caller gets a new
    ''' List built from the collection's values, so adding to or removing from that list leaves
    ''' mcolSWLiveTrades unchanged.
    ''' </summary>
    Private Function TradeIDs() As List(Of Long) Implements ITradePlanManager.TradeIDs
        InitTrades()
        Return mcolSWLiveTrades.Values.ToList()
    End Function
    ''' <summary>
    ''' Only plans targeting an option spread are changed. Template style collapses each condition
    ''' to a single oc_OptionSpread clone of its first oc_OptionSpreadActual order. Live style
    ''' replaces every oc_OptionSpread order with an actual order plus an offset order of the
    ''' opposite action; for example, a Buy spread becomes a Buy actual and a Sell offset.
    ''' IdentifyLegs runs once after all steps are rewritten.
    ''' </summary>
    Public Sub CreateSpreadPlan(ByVal oTradePlan As ITradePlan, ByVal bTemplateStyle As Boolean) Implements ITradePlanManager.CreateSpreadPlan
        If oTradePlan.TemplateTarget <> ITradePlanTemplate.enuTemplateTarget.OptionSpread Then Exit Sub
        Dim oStep As ITradeStep
        Dim oCondition As ITradeCondition
        Dim oOrder As ITradePlanOrder
        Dim oNewOrder1 As ITradePlanOrder
        Dim oNewOrder2 As ITradePlanOrder
        If bTemplateStyle Then
            For Each oStep In oTradePlan.Steps
                For Each oCondition In oStep.Conditions
                    ' The loop walks OrdersCopy while the changes go to Orders. Exit For stops at
                    ' the first match, and Clear removes every other order in that condition.
                    For Each oOrder In oCondition.OrdersCopy
                        If oOrder.OrderClass = IOrder.enuOrderClass.oc_OptionSpreadActual Then
                            oNewOrder1 = oOrder.Clone()
                            oNewOrder1.OrderClass = IOrder.enuOrderClass.oc_OptionSpread
                            oCondition.Orders.Clear()
                            oCondition.Orders.Add(oNewOrder1)
                            Exit For
                        End If
                    Next
                Next
            Next
        Else
            For Each oStep In oTradePlan.Steps
                For Each oCondition In oStep.Conditions
                    For Each oOrder In oCondition.OrdersCopy
                        If oOrder.OrderClass = IOrder.enuOrderClass.oc_OptionSpread Then
                            oNewOrder1 = oOrder.Clone()
                            oNewOrder2 = oOrder.Clone()
                            oNewOrder1.OrderClass = IOrder.enuOrderClass.oc_OptionSpreadActual
                            oNewOrder2.OrderClass = IOrder.enuOrderClass.oc_OffSetOptionSpreadActual
                            ' Buy pairs with Sell and SellShort with BuyToCover, in both
                            ' directions. Any other action leaves the offset clone with the same
                            ' action as the original order.
                            Select Case oNewOrder1.OrderAction
                                Case IOrder.enuOrderAction.oaBuy
                                    oNewOrder2.OrderAction = IOrder.enuOrderAction.oaSell
                                Case IOrder.enuOrderAction.oaSellShort
                                    oNewOrder2.OrderAction = IOrder.enuOrderAction.oaBuyToCover
                                Case IOrder.enuOrderAction.oaBuyToCover
                                    oNewOrder2.OrderAction = IOrder.enuOrderAction.oaSellShort
                                Case IOrder.enuOrderAction.oaSell
                                    oNewOrder2.OrderAction = IOrder.enuOrderAction.oaBuy
                            End Select
                            oCondition.Orders.Remove(oOrder)
                            oCondition.Orders.Add(oNewOrder1)
                            oCondition.Orders.Add(oNewOrder2)
                        End If
                    Next

                Next
            Next

        End If

        oTradePlan.IdentifyLegs()
    End Sub
    ''' <summary>
    ''' Runs the option finder for one direction on a clone of the template and returns that clone's
    ''' long or short plan. The plan is returned unchanged when the finder finds nothing. It returns
    ''' Nothing when the template is missing, the symbol is not optionable, or the clone lacks the
    ''' requested plan. The finder itself is created before these checks.
    ''' </summary>
    Public Function FindOptionPlan(ByVal oTemplate As ITradePlanTemplate, ByVal oDP As COTDPBase, ByVal nRec As Integer, ByVal bLong As Boolean, ByVal fInitialQuantity As Single) As ITradePlan Implements ITradePlanManager.FindOptionPlan
        Dim oOptionFinder As New COptionFinder(Me, oDP)
        If oTemplate Is Nothing Then Return Nothing
        If oDP.SupportsOptions = False Then Return Nothing
        ' The cached historical chain is cleared before the target points and the search are
        ' computed at nRec.
        oDP.OptionData.ClearHistChain()
        Dim plan As ITradePlan
        Dim oExpRes As List(Of COptionFinderResult)
        Dim oBestExpRes As COptionFinderResult
        Dim oNewTemplate As ITradePlanTemplate
        ' The clone is made with the shared stops and utility, and the returned plan comes from
        ' it. Find below is still given the original oTemplate.
        oNewTemplate = oTemplate.Clone(Me.mcolAllStops, moOTUtility)
        If bLong Then
            plan = oNewTemplate.LongPlan
        Else
            plan = oNewTemplate.ShortPlan
        End If
        If plan Is Nothing Then Return Nothing
        ' IIf returns Object, which Option Strict Off lets convert to the direction enum.
        Dim nDirection As IOptionFinderSettings.enuOptionFinderDirection = IIf(bLong, IOptionFinderSettings.enuOptionFinderDirection.LongOnly, IOptionFinderSettings.enuOptionFinderDirection.ShortOnly)

        Dim dblPtLoc As Boolean

        Dim TargetArr As System.Drawing.PointF() = COptionFinder.GetTargetPoints(bLong, oDP, plan.OptionFinderSettings, Nothing, nRec, nDirection, dblPtLoc)

        oExpRes = oOptionFinder.Find(oTemplate, plan.OptionFinderSettings, TargetArr, nDirection, fInitialQuantity, nRec)

        If oExpRes IsNot Nothing Then
            If oExpRes.Count > 0 Then
                ' With Highest set, gain, margin and reward-risk results use the Desc comparers
                ' and the two risk objectives use the Asc ones. Without Highest each choice is
                ' reversed. Result 0 is then taken as the best.
                If plan.OptionSearchSettings.Highest Then
                    Select Case plan.OptionSearchSettings.SearchObjective
                        Case IOptionSearchSettings.enuOptionSearchObjective.Dollar
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByGainDollarDesc)
                        Case IOptionSearchSettings.enuOptionSearchObjective.Percent
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByGainPercentDesc)
                        Case IOptionSearchSettings.enuOptionSearchObjective.Margin
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByMarginDesc)

                        Case IOptionSearchSettings.enuOptionSearchObjective.RiskAsDollarAmount
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByRiskDollarAsc)

                        Case IOptionSearchSettings.enuOptionSearchObjective.RiskAsPercentAmount
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByRiskPercentAsc)

                        Case IOptionSearchSettings.enuOptionSearchObjective.RewardRiskRatio
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByRewardRiskDesc)

                    End Select
                Else
                    Select Case plan.OptionSearchSettings.SearchObjective
                        Case IOptionSearchSettings.enuOptionSearchObjective.Dollar
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByGainDollarAsc)
                        Case IOptionSearchSettings.enuOptionSearchObjective.Percent
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByGainPercentAsc)
                        Case IOptionSearchSettings.enuOptionSearchObjective.Margin
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByMarginAsc)

                        Case IOptionSearchSettings.enuOptionSearchObjective.RiskAsDollarAmount
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByRiskDollarDesc)

                        Case IOptionSearchSettings.enuOptionSearchObjective.RiskAsPercentAmount
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByRiskPercentDesc)

                        Case IOptionSearchSettings.enuOptionSearchObjective.RewardRiskRatio
                            oExpRes.Sort(AddressOf COptionFinder.SortResutsByRewardRiskAsc)
                    End Select
                End If
                oBestExpRes = oExpRes(0)
                ' Only positions with the primary or secondary compare-benchmark class are turned
                ' into plan orders. Their leg, class, ITM, roll, expiration and offset settings
                ' are copied, and UseWeeklyOptions is forced to False before the plan takes the
                ' leg info.
                For i As Integer = 0 To oBestExpRes.Positions.Count - 1
                    If oBestExpRes.Positions(i).OrderClass = IOrder.enuOrderClass.oc_PrimaryCompareBenchmark OrElse oBestExpRes.Positions(i).OrderClass = IOrder.enuOrderClass.oc_SecondaryCompareBenchmark Then
                        Dim oPlanOrder As New CTradePlanOrder
                        oPlanOrder.LegID = oBestExpRes.Positions(i).LegID
                        oPlanOrder.OrderClass = oBestExpRes.Positions(i).OrderClass
                        oPlanOrder.OptionITM = oBestExpRes.Positions(i).OptionITM
                        oPlanOrder.OptionRoll = oBestExpRes.Positions(i).OptionRoll
                        oPlanOrder.OptionExpiration = oBestExpRes.Positions(i).OptionExpiration
                        oPlanOrder.OptionOffsetAmount = oBestExpRes.Positions(i).OptionOffsetAmount
                        oPlanOrder.UseWeeklyOptions = False
                        'opt updated with POS weekly expiration settings
                        plan.CopyLegInfo(oPlanOrder)
                    End If
                Next
            End If
        End If

        Return plan

    End Function
#End Region

#End Region 'Public Interface

#Region "Public Interface Properites"
    Private WriteOnly Property BrokerageDB() As Object Implements ITradePlanManager.BrokerageDB
        Set(ByVal Value As Object)
            moBrokerageDB = Value
        End Set
    End Property

    Private ReadOnly Property DefaultTemplate() As String Implements ITradePlanManager.DefaultTemplate
        Get
            Return msDefaultTemplate
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for a chart ID that is not in the collection, which is the case the drawing
    ''' and mouse methods below test for.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal sChartID As String) As CGraphBase Implements ITradePlanManager.Item
        Get
            If mcolTradePlanPlots.Contains(sChartID) Then
                Item = mcolTradePlanPlots.Item(sChartID)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Private ReadOnly Property FulcrumManager() As IFulcrumManager Implements ITradePlanManager.FulcrumManager
        Get
            Return moFulcrumManager
        End Get
    End Property
    ''' <summary>
    ''' Hands out the mcolThrottleTrades object itself, so changes a caller makes to it change the
    ''' manager's collection.
    ''' </summary>
    Private ReadOnly Property ThrottleTrades() As SortedList(Of String, TypeThrottleTrade) Implements ITradePlanManager.ThrottleTrades
        Get
            Return mcolThrottleTrades
        End Get
    End Property
#End Region

#Region "Chart plots"
    ''' <summary>
    ''' The chart's plot manager, made the first time the chart asks and kept under its chart ID,
    ''' where Item finds it; each time it is set up on the chart's picture and its bars as they are
    ''' now, with the chart as its graph manager.
    ''' </summary>
    Private Function ChartPlot(ByVal sChartID As String, ByVal oPicture As IOTPicture, ByVal oDP As CNSDPBase) As CTradePlanPlotManager
        ' TryCast gives Nothing if nothing is stored under the ID or what is stored is not a
        ' CTradePlanPlotManager.
        Dim oPlot As CTradePlanPlotManager = TryCast(Item(sChartID), CTradePlanPlotManager)
        If oPlot Is Nothing Then
            oPlot = New CTradePlanPlotManager(Me, moDataManager, moOTUtility)
            mcolTradePlanPlots.Add(sChartID, oPlot)
        End If
        ' Initialize runs on every call, including for a manager that already exists, so the
        ' manager always holds the picture and data from the latest call. The IOTGraphManager cast
        ' is Nothing if the picture does not implement it.
        oPlot.Initialize(oPicture, TryCast(oPicture, IOTGraphManager), oDP)
        Return oPlot
    End Function

    ''' <summary>The width the chart leaves beside its price scale for the plan's markers (0 when it draws none).</summary>
    Public Function ChevronAreaWidth(ByVal sChartID As String, ByVal oPicture As IOTPicture, ByVal oDP As CNSDPBase) As Integer
        ' Returns 0 without touching the collection when the picture or data is missing.
        ' Otherwise, besides measuring, this call creates or re-initializes the chart's plot
        ' manager through ChartPlot, which the drawing and mouse methods need to find anything
        ' under the chart ID.
        If oPicture Is Nothing OrElse oDP Is Nothing Then Return 0
        Return ChartPlot(sChartID, oPicture, oDP).ChevronAreaWidth()
    End Function

    ''' <summary>Draws the plan of the chart's symbol (markers, stops, option curves) into the chart's buffers.</summary>
    Public Sub DrawIntoBuffers(ByVal oDP As CNSDPBase, ByVal oPlot As CSystemPlotBase, ByVal sChartID As String)
        Dim oPlotManager As CTradePlanPlotManager = TryCast(Item(sChartID), CTradePlanPlotManager)
        ' Nothing is drawn for an unregistered chart or for data with no bars.
        If oPlotManager Is Nothing OrElse oDP Is Nothing OrElse oDP.NumRec <= 0 Then Exit Sub
        Dim oPicture As IOTPicture = CType(oPlotManager, IOTGraphManager).OTPicture
        If oPicture Is Nothing Then Exit Sub
        ' The device scale supplies the drawing zone's origin and size, and the whole bar range is
        ' drawn; with NumRec 250 that is bars 0 through 249.
        Dim tZone As tScale = oPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale
        oPlotManager.Draw(tZone.fOriginX, tZone.fOriginY, tZone.fWidth, tZone.fHeight, 0, oDP.NumRec - 1)
    End Sub

    ''' <summary>Replays what DrawIntoBuffers drew for the chart.</summary>
    Public Sub DrawBuffers(ByVal sChartID As String)
        Dim oPlotManager As CTradePlanPlotManager = TryCast(Item(sChartID), CTradePlanPlotManager)
        ' Does nothing when no plot manager is registered for the chart.
        If oPlotManager IsNot Nothing Then oPlotManager.DrawBuffers()
    End Sub

    ''' <summary>The chart closed or shows other bars: its plot manager lets go of them and is dropped.</summary>
    Public Sub DestroyPlot(ByVal sChartID As String)
        Dim oPlotManager As CTradePlanPlotManager = TryCast(Item(sChartID), CTradePlanPlotManager)
        If oPlotManager Is Nothing Then Exit Sub
        ' The manager is removed from the collection before Terminate and Dispose, so a later
        ' lookup cannot return one that is being torn down or has been disposed.
        mcolTradePlanPlots.Remove(sChartID)
        oPlotManager.Terminate()
        CType(oPlotManager, IDisposable).Dispose()
    End Sub

    ''' <summary>
    ''' Forwards the event to the chart's plot manager and returns its result. It returns False when
    ''' the chart has none, and AndAlso keeps the call from being made on Nothing.
    ''' </summary>
    Public Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                              ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean
        Dim oPlotManager As CGraphBase = Item(sChartID)
        Return oPlotManager IsNot Nothing AndAlso oPlotManager.MouseMove(nButton, Shift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
    End Function

    ''' <summary>
    ''' Same lookup and False default as MouseMove, for a button press.
    ''' </summary>
    Public Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                              ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean
        Dim oPlotManager As CGraphBase = Item(sChartID)
        Return oPlotManager IsNot Nothing AndAlso oPlotManager.MouseDown(nButton, Shift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
    End Function

    ''' <summary>
    ''' Same lookup and False default as MouseMove, for a button release.
    ''' </summary>
    Public Function MouseUp(ByVal Button As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                            ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean
        Dim oPlotManager As CGraphBase = Item(sChartID)
        Return oPlotManager IsNot Nothing AndAlso oPlotManager.MouseUp(Button, Shift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
    End Function
#End Region

#End Region 'Methods
End Class 'CTradePlanManager
