' Turns the current long and short signals into throttle entry trades sized against the default
' account's buying power, for the throttle panel held in moTradeThrottle. Each panel event routes
' into ObtainCurrentThrottlePositions, which filters signals with AllowedThrottleSignals, splits
' them into packs with CalculatePackTrades, sizes each candidate with CalculateThrottleQuantity,
' and then either books it through SubmitThrottleTrade or only adds up the funds it would need for
' a preview. The same pass reads mcolThrottleTrades, the open positions and the panel controls, so
' its results follow whatever the panel shows at that moment. The rest of the code builds
' single-order trade plan templates and runs an auto trade plan request behind the mbPlanRequest
' re-entry flag. With Option Strict Off, the Double results of Math.Floor are converted implicitly
' when they are stored in Integer variables.
Option Strict Off
Option Explicit On

Imports DravoNo
Imports VTUtility100
Imports VTIndicators100
Imports VTProcess100
Imports stdole
Imports VTCore100
Imports EvveRen
Imports VTEditor100
Imports VTVBA100
Imports VTReportingEngine100
Imports VTGraphs100


Partial Public Class CTradePlanManager
    Implements ITradePlanManager
    Implements IOrderEventsNotify
    Implements IPositionEventsNotify
    Implements IOTDataNotify
    Implements IOTDataNotifyTicks
    Implements INSAnalyzeNotify

#Region "Constants"
#End Region

#Region "Private Variables"

    Private mbProcessing As Boolean
    ''' <summary>
    ''' True only while CreateThrottleTradePlanAuto is running a request; a second request made in
    ''' that window is turned away with a message instead of running alongside the first.
    ''' </summary>
    Private mbPlanRequest As Boolean
    Private mbRefreshing As Boolean
#End Region

#Region "Control Events"
    ''' <summary>
    ''' Trade path: logs the account, runs the position pass with bTrade True so candidates are
    ''' booked into trades, then refreshes the panel. Exceptions are caught only when
    ''' FilterNativeException accepts them, and that call also fills sStack.
    ''' </summary>
    Private Sub moTradeThrottle_OnTradeThrottle() Handles moTradeThrottle.OnTradeThrottle
        Dim sStack As String = String.Empty
        Try

            LogTradeThrottle(String.Format("--- Enter Trades: {0}.", goBrokerManager.DefaultBroker.DefaultAccount.AccountName), True, TRADE_THROTTLE_LOG)
            ObtainCurrentThrottlePositions(True, False)
            RefreshTradeThrottle()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            ' Appends the native stack gathered by the exception filter to the managed stack
            ' trace, so both appear in one log entry.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Preview path: bTrade is False, so nothing is booked. bUseAllBP asks the pass to search for
    ''' the largest percent-per-trade that still fits the allocation.
    ''' </summary>
    Private Sub moTradeThrottle_OnUpdateTradeThrottlePotential(ByVal bUseAllBP As Boolean) Handles moTradeThrottle.OnUpdateTradeThrottlePotential
        Dim sStack As String = String.Empty
        Try

            ObtainCurrentThrottlePositions(False, bUseAllBP)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, True)
        End Try
    End Sub

    Private Sub moTradeThrottle_OnUpdateThrottleStatus() Handles moTradeThrottle.OnUpdateThrottleStatus
        Dim sStack As String = String.Empty
        Try

            UpdateThrottleStatus()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' bOption is ByRef and is left as the caller set it when there is no trade plan, when the
    ''' strategy plan is selected, or when no template matches the selected name.
    ''' </summary>
    Private Sub moTradeThrottle_IsOptionTradePlan(ByRef bOption As Boolean) Handles moTradeThrottle.IsOptionTradePlan
        Dim sStack As String = String.Empty
        Try

            If moTradeThrottle.cmbTradeplan.SelectedItem.ToString = NO_TRADEPLAN Then Exit Sub
            If moTradeThrottle.cmbTradeplan.SelectedItem.ToString = STRATEGY_TRADEPLAN Then Exit Sub
            Dim oTemplate As ITradePlanTemplate = TradePlanTemplate(moTradeThrottle.cmbTradeplan.SelectedItem.ToString)
            If oTemplate Is Nothing Then Exit Sub
            bOption = (oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.eOption)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Two modes share one walk over the signals. With bTrade True, candidates are checked against
    ''' the total allocation and collected in colTrades. With bTrade False, their needed funds are
    ''' summed into dCurrentFunds to drive the margin meter. bUseAllBP repeats the walk at rising
    ''' bp/trade values.
    ''' </summary>
    Private Sub ObtainCurrentThrottlePositions(ByVal bTrade As Boolean, ByVal bUseAllBP As Boolean)
        If moOTUtility Is Nothing Then Return
        If moTradeThrottle Is Nothing Then Return
        ' Nothing is computed while the panel is hidden, so preview events from a closed panel do
        ' nothing.
        If moTradeThrottle.Visible = False Then Return

        Dim sProfile As String = moOTUtility.ProfileName

        Dim oLongSignal() As tSymbol
        Dim eLongSignals() As enuSignals
        Dim eLongPattern() As enuPatternDirection
        Dim bUseLongPattern() As Boolean
        Dim bLongPattern() As Boolean

        Dim oShortSignal() As tSymbol
        Dim eShortSignals() As enuSignals
        Dim eShortPattern() As enuPatternDirection
        Dim bUseShortPattern() As Boolean
        Dim bShortPattern() As Boolean

        Dim bOnlyPattern As Boolean

        'get our current signals and patterns
        moOTUtility.GetCurrentSignalsAndPatterns(oLongSignal, eLongSignals, eLongPattern, oShortSignal, eShortSignals, eShortPattern, bOnlyPattern)

        Dim bPeriodicity As enuPeriodicity
        Dim nCompression As Short
        moOTUtility.GetCurrentPC(bPeriodicity, nCompression)

        ' The signal arrays are filled by GetCurrentSignalsAndPatterns; if either side comes back
        ' Nothing, the pass stops before touching any display.
        If oLongSignal Is Nothing Then Return
        If oShortSignal Is Nothing Then Return

        Dim fAllocation As Single = 0 'this is bp/trade
        Dim fTotalAlloc As Single = 0 'this is allocation of available funds (the entire throttle setting)
        ' An empty box leaves the value at 0. Text that is not numeric makes CSng throw.
        If moTradeThrottle.nudBPperTrade.Text.Length <> 0 Then
            fAllocation = CSng(moTradeThrottle.nudBPperTrade.Text)
        End If
        If moTradeThrottle.txtTotalAllocation.Text.Length <> 0 Then
            fTotalAlloc = CSng(moTradeThrottle.txtTotalAllocation.Text)
        End If

        ' The margin meter's filled height is taken as a percent of its full height; for example,
        ' 30 of 200 pixels gives 15.
        Dim dAllowedMarginPercent As Single = CSng(CDbl(moTradeThrottle.ctlMargin.Value1Height) / moTradeThrottle.ctlMargin.MeterHeight) * 100

        'ok, get our throttle longs/shorts
        Dim colSignalsLong As New SortedList(Of Integer, tSymbol)
        Dim colSignalsShort As New SortedList(Of Integer, tSymbol)
        ' bForming is True only when none of the signal or pattern filter boxes is checked. It
        ' then changes both the pack layout and which side each slot takes.
        Dim bForming As Boolean = (moTradeThrottle.chkNewSignal.Checked OrElse moTradeThrottle.chkFormingSignal.Checked OrElse _
                                   moTradeThrottle.chkReinforcingSignal.Checked OrElse moTradeThrottle.chkInSignal.Checked OrElse _
                                   moTradeThrottle.chkPattern.Checked OrElse moTradeThrottle.chkRequireSignal.Checked OrElse _
                                   moTradeThrottle.chkRequirePattern.Checked OrElse moTradeThrottle.chkGroupConf.Checked) = False

        Dim nLong, nShort As Integer
        ' Both calls write into the same long and short collections and counters: first the long
        ' signals, then the short ones. The pack loop below reads these collections by consecutive
        ' integer keys starting at 0 and stops a pack at the first missing key.
        AllowedThrottleSignals(True, bForming, oLongSignal, eLongSignals, eLongPattern, bUseLongPattern, bLongPattern, bPeriodicity, nCompression, colSignalsLong, nLong, colSignalsShort, nShort)
        AllowedThrottleSignals(False, bForming, oShortSignal, eShortSignals, eShortPattern, bUseShortPattern, bShortPattern, bPeriodicity, nCompression, colSignalsLong, nLong, colSignalsShort, nShort)

        Dim sBroker As String = goBrokerManager.DefaultBroker.Broker
        Dim sAccount As String = goBrokerManager.DefaultBroker.DefaultAccount.AccountName

        Dim bpTrade As Single
        ' The bp search starts at 2 percent per trade and rises by 1 on each pass of the Do loop.
        If bUseAllBP = True Then bpTrade = 2
        If bUseAllBP = True Then goMouse.Busy()

        ' nLong and nShort are reused as read cursors inside the loop, so the counts of available
        ' signals are kept here for the label at the end.
        Dim nStartingLongs As Integer = nLong
        Dim nStartingShorts As Integer = nShort

        'Loop the calculation of a bp/trade if available funds is not hit
        Dim colTrades As New SortedList(Of String, TypeThrottleTrade)
        ' Data providers are cached by symbol key for the whole call, so later passes of the bp
        ' search do not fetch the same series again. Nothing is cached across calls.
        Dim colDPs As New SortedList(Of String, CNSDPBase)

        Dim nLongPacks, nShortPerPack, nLongPerPack As Integer
        Dim nLongTrades, nShortTrades As Integer
        Dim dFinalBP, dTotalFinalBP, dCurrentFunds As Double
        ' When CalculatePackTrades returns False, the loop is skipped and the display code runs
        ' with zero funds and no trades.
        If CalculatePackTrades(nLong, nShort, bForming, nLongPacks, nShortPerPack, nLongPerPack) = True Then
            Do
                'The throttle limit must include ALL capital allocated, not just the available BP
                ' Therefore we will include negative currentBP in our calculation
                dFinalBP = Math.Abs(goBrokerManager.DefaultBroker.DefaultAccount.LongPositionsValue) + Math.Abs(goBrokerManager.DefaultBroker.DefaultAccount.ShortPositionsValue)
                ' Total capital is the current BP plus the absolute value of all open positions.
                ' For example, a BP of 50,000 with 30,000 long and 20,000 short gives dFinalBP
                ' 50,000 and dTotalFinalBP 100,000.
                dTotalFinalBP = goBrokerManager.DefaultBroker.DefaultAccount.CurrentBP + dFinalBP

                ' The preview starts from funds already committed and adds each candidate's needed
                ' funds to that.
                dCurrentFunds = dFinalBP

                'We just care about buying/selling power here.  If we do not have any funds
                If dTotalFinalBP <= 0 Then
                    ' Done is called here even when Busy was never called because bUseAllBP was
                    ' False.
                    goMouse.Done()
                    Exit Sub
                End If
                'When not caculating all Bp we need to be sure we use the
                ' the users current bp/trade setting and not what is left over from the previous loop. 
                If bUseAllBP = False Then
                    bpTrade = fAllocation
                End If

                ' The cursors are reset on each pass, so every bpTrade trial walks the same
                ' signals from the start.
                nLong = 0
                nShort = 0
                For i As Integer = 0 To nLongPacks - 1
                    'Break if we hit the throttle limit. 
                    If (bTrade = True) AndAlso (moTradeThrottle.chkAny.Checked = False) AndAlso ((i + 1) * nShortPerPack) * bpTrade > fTotalAlloc - dAllowedMarginPercent Then Exit For
                    For j As Integer = 0 To nShortPerPack - 1
                        Dim oSignal As tSymbol
                        Dim eAction As IOrder.enuOrderAction
                        ' The first nLongPerPack slots of each pack take longs and the rest take
                        ' shorts, unless bForming without bOnlyPattern makes every slot a long.
                        ' Exit For leaves only the current pack; the outer loop goes on to the
                        ' next pack.
                        If (bForming = True AndAlso bOnlyPattern = False) OrElse j < nLongPerPack Then
                            If colSignalsLong.ContainsKey(nLong) = False Then Exit For
                            oSignal = colSignalsLong.Item(nLong)
                            eAction = IOrder.enuOrderAction.eLong
                            nLong += 1
                        Else
                            If colSignalsShort.ContainsKey(nShort) = False Then Exit For
                            oSignal = colSignalsShort.Item(nShort)
                            eAction = IOrder.enuOrderAction.eShort
                            nShort += 1
                        End If

                        ' The key combines broker, account and symbol identity. It indexes
                        ' mcolThrottleTrades, colTrades and colDPs, so one symbol is counted only
                        ' once per pass.
                        Dim sKey As String = CTradePlanUtils.CreateKey(sBroker, sAccount, oSignal.sSymbol, oSignal.sCountry, oSignal.sExchange, oSignal.nSymbolType)
                        Dim oPos As IPositionManager = goBrokerManager.DefaultBroker.OpenPositionCollection.Position(sAccount, oSignal.sSymbol, oSignal.sCountry, oSignal.sExchange, oSignal.nSymbolType)
                        Dim bOpenPosition As Boolean = Not oPos Is Nothing
                        ' There are three cases. A symbol already traded in this throttle session
                        ' has its recorded funds added when its position is gone. A symbol with an
                        ' open position, or one already booked in this pass, is skipped. Anything
                        ' else becomes a new candidate.
                        If mcolThrottleTrades.ContainsKey(sKey) = True Then
                            'If we have traded this signal in this throttle session
                            If bOpenPosition = False Then dFinalBP += mcolThrottleTrades(sKey).dFundsNeeded
                        ElseIf bOpenPosition = True OrElse colTrades.ContainsKey(sKey) = True Then
                            ' Changing the For variable gives the slot back, so a skipped symbol
                            ' does not use up a pack slot in pattern-only mode. The cursor has
                            ' already moved on, so the next iteration reads the next signal.
                            If bOnlyPattern AndAlso moTradeThrottle.chkAny.Checked = False Then j -= 1
                            If bOpenPosition = True Then dFinalBP += Math.Abs(oPos.AllPositionsValue(moOTUtility, moDataManager))
                        Else
                            Dim oDP As CNSDPBase
                            ' Both statements after Else belong to the Else branch, so only newly
                            ' fetched providers are added to the cache. A Nothing result is cached
                            ' too and is then skipped by the check below.
                            If colDPs.ContainsKey(sKey) = True Then oDP = colDPs(sKey) Else oDP = moDataManager.GetDP(oSignal.sSymbol, oSignal.sCountry, oSignal.sExchange, oSignal.nSymbolType, bPeriodicity, nCompression) : colDPs.Add(sKey, oDP)
                            If Not oDP Is Nothing AndAlso oDP.NumRec > 0 Then
                                Dim nEndRec As Integer
                                Dim dEndDate As Date
                                Dim dLastClose As Double
                                ' Fills the last bar's record index, date and close, which are
                                ' used for sizing and booking the trade.
                                moDataManager.GetLastBarInfo(oDP, True, nEndRec, dEndDate, dLastClose)

                                If dLastClose > 0 Then
                                    Dim nQuantity As Integer
                                    Dim dMargin, dFundsNeeded As Double
                                    ' Every candidate is sized against the same total capital, not
                                    ' against what is left over, so trades in one pass are the
                                    ' same size for the same price.
                                    nQuantity = CalculateThrottleQuantity(eAction = IOrder.enuOrderAction.eLong, dLastClose, dTotalFinalBP, bpTrade, oDP, sProfile, nEndRec, dEndDate, dMargin, dFundsNeeded)

                                    If bTrade = True Then
                                        ' False means the allocation is reached or would be
                                        ' passed; that ends the current pack, and later packs
                                        ' still try their own signals.
                                        If SubmitThrottleTrade(sProfile, oSignal, sKey, eAction, oDP, nEndRec, dEndDate, dLastClose, nQuantity, dTotalFinalBP, fTotalAlloc, dMargin, dFundsNeeded, dFinalBP, colTrades, nLongTrades, nShortTrades) = False Then Exit For
                                    Else
                                        ' In preview mode, the funds are only added up and never
                                        ' checked against the allocation here.
                                        dCurrentFunds += dFundsNeeded
                                    End If
                                End If
                            End If
                        End If

                    Next
                Next
                ' Without bUseAllBP, a single pass at the user's bp/trade is the result.
                If bUseAllBP = False Then
                    Exit Do
                Else
                    ' The first bpTrade whose funds pass the target means the value before it was
                    ' the last that fit, and that value is written back. For example, with capital
                    ' 100,000 and an allocation of 50, a pass at 7 that exceeds 50,000 writes 6.
                    ' Exit Sub skips the display update below.
                    If dCurrentFunds > dTotalFinalBP / 100 * fTotalAlloc Then
                        moTradeThrottle.nudBPperTrade.Value = CInt(bpTrade - 1)
                        goMouse.Done()
                        Exit Sub
                    Else
                        bpTrade += 1
                    End If
                    ' If even 100 percent per trade does not reach the allocation, the box is set
                    ' to 0 and the display still runs.
                    If bpTrade > 100 Then
                        moTradeThrottle.nudBPperTrade.Value = 0
                        Exit Do
                    End If
                End If
            Loop
        End If

        If bUseAllBP = True Then goMouse.Done()
        If bTrade = True Then
            moTradeThrottle.DisplayPotentialTrades(colTrades)
        Else
            UpdateThrottleStatus()

            Dim nValue1Bottom As Integer
            If dTotalFinalBP > 0 Then
                ' The expected bottom of the meter is the share of capital used, scaled by the
                ' max-margin label. For example, 40,000 of 100,000 with a label of 80 gives 0.5,
                ' so the bottom sits at half the height. Math.Min keeps the ratio at or below 1,
                ' so the result is never negative.
                nValue1Bottom = CInt(moTradeThrottle.ctlMargin.MeterHeight * (1 - Math.Min(1, dCurrentFunds / dTotalFinalBP / CType(moTradeThrottle.lblMaxMargin.Text, Single) * 100)))
            Else
                nValue1Bottom = moTradeThrottle.ctlMargin.Value1Bottom
            End If
            ' The expected mark is never placed above the current top of the first value.
            nValue1Bottom = Math.Min(nValue1Bottom, moTradeThrottle.ctlMargin.Value1Top)
            moTradeThrottle.ctlMargin.ExpectedValue = nValue1Bottom
            ' In pattern-only mode, the short arrays are passed as the source for the display;
            ' otherwise the long arrays are.
            If bOnlyPattern = True Then moTradeThrottle.DisplayFLValues(oShortSignal, eShortSignals, eShortPattern, bUseShortPattern, bShortPattern, sAccount, goBrokerManager.DefaultBroker.OpenPositionCollection, goBrokerManager.DefaultBroker.OpenOrderCollection, colSignalsLong, colSignalsShort, bTrade) Else moTradeThrottle.DisplayFLValues(oLongSignal, eLongSignals, eLongPattern, bUseLongPattern, bLongPattern, sAccount, goBrokerManager.DefaultBroker.OpenPositionCollection, goBrokerManager.DefaultBroker.OpenOrderCollection, colSignalsLong, colSignalsShort, bTrade)

            ' Shows the counts from before the loop, because the loop used nLong and nShort as
            ' cursors.
            moTradeThrottle.lblExpLS.Text = TL("Avail. Longs: " & nStartingLongs.ToString & "; Avail. Shorts: " & nStartingShorts.ToString & ".")
        End If
    End Sub

    ''' <summary>
    ''' Returns the quantity to trade and sets dMargin, the cost per unit, and dFundsNeeded. dMargin
    ''' defaults to 1. dFundsNeeded is left as the caller passed it when no branch sets it, such as
    ''' for symbol types other than stock and forex.
    ''' </summary>
    Private Function CalculateThrottleQuantity(ByVal bLong As Boolean, ByVal dLastClose As Double, ByVal dInitialBP As Double, ByVal fAllocation As Single, ByVal oDP As CNSDPBase, ByVal sProfile As String, ByVal nEndRec As Integer, ByVal dEndDate As Date, ByRef dMargin As Double, ByRef dFundsNeeded As Double) As Integer
        If dLastClose <= 0 Then Return 0
        dMargin = 1

        Dim dBidAskValue As Double
        Dim nTradeQuantity, nQuantity As Integer
        Dim oDO As IOTRTData
        Dim oSymbolInfo As INSSymbol

        'First we need to handle the portion of the throttle config specific to tradeplan.
        If moTradeThrottle.cmbTradeplan.SelectedItem.ToString <> NO_TRADEPLAN Then
            Dim oTemplate As ITradePlanTemplate
            Dim oCO As CTradeSize

            If moTradeThrottle.cmbTradeplan.SelectedItem.ToString = STRATEGY_TRADEPLAN Then
                With oDP
                    ' The strategy choice looks up the template saved for this symbol and period,
                    ' and falls back to the default template when none is found.
                    oTemplate = LoadSignalTemplate(sProfile, .Symbol, .Country, .Exchange, .SymbolType, .Periodicity, .Compression)
                End With
                If oTemplate Is Nothing Then oTemplate = TradePlanTemplate(msDefaultTemplate)
            Else
                oTemplate = TradePlanTemplate(moTradeThrottle.cmbTradeplan.SelectedItem.ToString)
            End If

            If oTemplate IsNot Nothing AndAlso oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.eOption Then
                ' An option template on a symbol without options support, or without symbol info,
                ' makes the quantity 0 so the candidate is skipped.
                If oDP.SupportsOptions = False Then Return 0

                If Not moOTUtility.GetSymbolInfo(oDP.Symbol, oDP.Country, oSymbolInfo) Then Return 0

                oCO = New CTradeSize(oSymbolInfo, dEndDate, dLastClose, 0, moClient.OrderSupport, sProfile, False)

                ' The per-unit cost comes from the long or short plan of the template, rounded to
                ' the tick size.
                dBidAskValue = COrderUtils.RoundPrice(oCO.Margin(oDP, nEndRec, CType(IIf(bLong, oTemplate.LongPlan, oTemplate.ShortPlan), ITradePlan)), oDP.TickSize)
                If Not (dBidAskValue > 0) Then Return 0

                ' For example, capital 100,000 at 5 percent gives 5,000; divided by a cost of 3.20
                ' that is 1,562, which the next line cuts down to 1,500, a whole multiple of 100.
                nTradeQuantity = Math.Floor(dInitialBP / 100 * fAllocation / dBidAskValue)

                nTradeQuantity = Math.Floor(nTradeQuantity / 100) * 100
                If nTradeQuantity = 0 Then Return 0
                dMargin = dBidAskValue
                dFundsNeeded = Math.Abs(nTradeQuantity * dBidAskValue)
                Return nTradeQuantity
            End If
        End If

        ' Price and spread filters apply only when chkAny is checked; the sizing below runs for
        ' every stock.
        If oDP.SymbolType = enuSymbolType.eStock Then
            If moTradeThrottle.chkAny.Checked = True Then
                If bLong = False AndAlso moTradeThrottle.mbMinShortPrice = True Then
                    If dLastClose < moTradeThrottle.mfMinShortPrice Then Return 0
                End If
                ' The spread check needs live bid and ask, so it is skipped in simulation mode.
                If moOTUtility.SimMode = False Then
                    If moTradeThrottle.mbMaxBidAskSpread = True Then
                        oDO = moDataManager.GetDataObject(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
                        If oDO Is Nothing = False Then
                            ' The spread is the absolute bid-ask gap; in percent mode it is
                            ' compared against the close. For example, 0.05 on a close of 20 is
                            ' 0.25 percent.
                            dBidAskValue = Math.Abs(oDO.GetRTFieldDouble(enuField.enuBid) - oDO.GetRTFieldDouble(enuField.enuAsk))
                            If moTradeThrottle.mbMaxBidAskPercent = True Then
                                If (dBidAskValue / dLastClose) * 100 > moTradeThrottle.mfMaxBidAskSpread Then Return 0
                            ElseIf dBidAskValue > moTradeThrottle.mfMaxBidAskSpread Then
                                Return 0
                            End If
                        End If
                    End If
                End If

            End If

            ' For example, 100,000 at 5 percent over a close of 25 gives 200 shares.
            nTradeQuantity = Math.Floor(dInitialBP / 100 * fAllocation / dLastClose)
            If moTradeThrottle.mbMaxSharesPerTrade = True Then nTradeQuantity = Math.Min(nTradeQuantity, moTradeThrottle.mnMaxSharesPerTrade)
            If moTradeThrottle.mbTradeInIncrements = True AndAlso moTradeThrottle.mnTradeInIncrements > 0 Then
                ' CInt rounds to the nearest whole number, with halves going to even, so with
                ' increments of 100, 250 shares become 200 and 270 become 300. The rounded size
                ' can therefore be above the budget-based size.
                nQuantity = CInt(nTradeQuantity / moTradeThrottle.mnTradeInIncrements) * moTradeThrottle.mnTradeInIncrements
                ' With odd lots not allowed, the rounded size is used even when it is 0. With odd
                ' lots allowed, the unrounded size is kept only when rounding would give 0.
                If moTradeThrottle.mbAllowOddLots = False Then
                    nTradeQuantity = nQuantity
                ElseIf nQuantity <> 0 Then
                    nTradeQuantity = nQuantity
                End If
            End If
            dFundsNeeded = Math.Abs(nTradeQuantity * dLastClose)
        ElseIf oDP.SymbolType = enuSymbolType.eForex AndAlso oDP.ProfitData Is Nothing = False Then
            dMargin = oDP.ProfitData.Margin
            If dMargin > 0 Then
                nTradeQuantity = Math.Floor(dInitialBP / 100 * fAllocation / dMargin)
                dFundsNeeded = Math.Abs(nTradeQuantity * dMargin)
            End If
        End If
        Return nTradeQuantity
    End Function

    ''' <summary>
    ''' Returns True to keep filling the pack and False to stop it. A zero quantity is skipped but
    ''' still returns True. dUsedBP, colTrades and the trade counts are updated ByRef for the
    ''' caller.
    ''' </summary>
    Private Function SubmitThrottleTrade(ByVal sProfile As String, ByVal tSymbol As tSymbol, ByVal sKey As String, ByVal oOrder As IOrder.enuOrderAction, ByVal oDP As CNSDPBase, ByVal nEndRec As Integer, ByVal dEndDate As Date, ByVal dLastClose As Double, ByVal nQuantity As Integer, ByVal dInitialBP As Double, ByVal fTotalAlloc As Single, ByVal dMargin As Double, ByVal dFundsNeeded As Double, ByRef dUsedBP As Double, ByRef colTrades As SortedList(Of String, TypeThrottleTrade), ByRef nLong As Integer, ByRef nShort As Integer) As Boolean
        If nQuantity <= 0 Then Return True

        ' The limit is the allocation percent of total capital. For example, 100,000 at 50 gives
        ' 50,000, so with 45,000 used a 6,000 trade is refused and not booked.
        If dUsedBP + dFundsNeeded > (dInitialBP / 100) * fTotalAlloc Then Return False

        ' Books the trade into colTrades and the long or short counters that the caller passed in.
        AddThrottleTrade(goBrokerManager.DefaultBroker.Broker, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, tSymbol, oDP, oDP.Periodicity, oDP.Compression, String.Empty, nQuantity, dLastClose, oOrder, dFundsNeeded, dMargin, sKey, True, colTrades, nLong, nShort)

        dUsedBP += dFundsNeeded
        ' A trade that lands exactly on the limit is still booked, and then the pack stops.
        If (dUsedBP >= dInitialBP / 100 * fTotalAlloc) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Builds a template with a plan only on the trade's side: one opening market order for the
    ''' full quantity on the default route. The other side keeps whatever a new CTradePlanTemplate
    ''' holds.
    ''' </summary>
    Private Function CreateThrottleTradePlanNone(ByVal oDP As CNSDPBase, ByVal tTrade As TypeThrottleTrade) As ITradePlanTemplate
        Dim oTemplate As ITradePlanTemplate = New CTradePlanTemplate

        Dim oPlan As ITradePlan = CreateCustomPlan(moClient.OrderSupport, oDP, False, tTrade.bLong)
        oPlan.AccountName = tTrade.sAccount
        oPlan.InitialQuantity = tTrade.nQuantity
        oPlan.Symbol = oDP.Symbol
        oPlan.Country = oDP.Country
        oPlan.Exchange = oDP.Exchange
        oPlan.SymbolType = oDP.SymbolType
        oPlan.TPExchange = oDP.TradePeriod(oDP.Periodicity, oDP.Compression).Exchange
        oPlan.Periodicity = oDP.Periodicity
        oPlan.Compression = oDP.Compression

        Dim oPlanOrder As ITradePlanOrder = New CTradePlanOrder()
        oPlanOrder.OrderType = IOrder.enuOrderType.eOpeningMarket
        oPlanOrder.OrderAction = CInt(IIf(tTrade.bLong, IOrder.enuOrderAction.eLong, IOrder.enuOrderAction.eShort))
        oPlanOrder.OrderRoute = EvveRen.COrderUtils.DefaultRoute
        oPlanOrder.Quantity = tTrade.nQuantity
        oPlanOrder.QuantityPercent = 100

        ' Replaces the first order of the first condition of the first step, so the plan from
        ' CreateCustomPlan must already have that slot.
        oPlan.Steps(0).Conditions(0).Orders()(0) = oPlanOrder

        If tTrade.bLong = True Then
            oTemplate.LongPlan = oPlan
        Else
            oTemplate.ShortPlan = oPlan
        End If

        Return oTemplate
    End Function

    ''' <summary>
    ''' Same shape as the throttle template, but every order detail comes from the order request;
    ''' its limit and stop prices are stored in the offset fields.
    ''' </summary>
    Private Function CreateCustomTradePlanTemplate(ByVal oDP As CNSDPBase, ByVal oOrder As CTypePlaceOrderDetails) As ITradePlanTemplate
        Dim oTemplate As ITradePlanTemplate = New CTradePlanTemplate

        Dim oPlan As ITradePlan = CreateCustomPlan(moClient.OrderSupport, oDP, False, (oOrder.nOrderAction = IOrder.enuOrderAction.eLong))
        oPlan.AccountName = oOrder.sAccountName
        oPlan.InitialQuantity = oOrder.fQuantity
        oPlan.Symbol = oDP.Symbol
        oPlan.Country = oDP.Country
        oPlan.Exchange = oDP.Exchange
        oPlan.SymbolType = oDP.SymbolType
        oPlan.TPExchange = oDP.TradePeriod(oDP.Periodicity, oDP.Compression).Exchange
        oPlan.Periodicity = oDP.Periodicity
        oPlan.Compression = oDP.Compression

        Dim oPlanOrder As ITradePlanOrder = New CTradePlanOrder()
        oPlanOrder.OrderType = oOrder.nOrderType
        oPlanOrder.OrderAction = oOrder.nOrderAction
        oPlanOrder.OrderRoute = oOrder.sOrderRoute
        oPlanOrder.Quantity = oOrder.fQuantity
        oPlanOrder.QuantityPercent = 100
        oPlanOrder.LimitOffset = oOrder.dLimitPrice
        oPlanOrder.StopOffset = oOrder.dStopPrice
        oPlanOrder.OrderTIF = oOrder.nOrderTIF

        oPlan.Steps(0).Conditions(0).Orders()(0) = oPlanOrder

        ' Any action other than eLong places the plan on the short side.
        If oOrder.nOrderAction = IOrder.enuOrderAction.eLong Then
            oTemplate.LongPlan = oPlan
        Else
            oTemplate.ShortPlan = oPlan
        End If

        Return oTemplate
    End Function

    ''' <summary>
    ''' Prepares and validates first, then submits, and returns False with sError set when either
    ''' step fails. A call made while another request is in progress returns early without touching
    ''' the flag.
    ''' </summary>
    Private Function CreateThrottleTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal oTemplate As ITradePlanTemplate, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bApplyToPosition As Boolean, ByRef sError As String) As Boolean
        If mbPlanRequest = True Then
            sError = TL("Processing requests, please try again later.")
            Return False
        End If
        'set our request processing, to prevent multiple requests
        mbPlanRequest = True
        ' The Finally block clears the flag on every exit after it is set, including the early
        ' Return False paths and exceptions, so a failed request does not block later ones.
        Try
            'First we prepare and validate all orders/positions
            If PrepareTradePlanAuto(oDP, nEntryRec, sAccountName, nOrderAction, bApplyToPosition, sError) = False Then
                Return False
            End If

            'If we make it this far, we are good to submit, so let's send our orders and add to TradePlanMonitor
            If SubmitTradePlanAuto(oDP, nEntryRec, dEntryPrice, sProfile, oTemplate, sAccountName, nOrderAction, fQuantity, bApplyToPosition, False, sError) = False Then
                Return False
            End If
        Finally
            'clear request processing flag
            mbPlanRequest = False
        End Try

        Return True
    End Function

End Class
