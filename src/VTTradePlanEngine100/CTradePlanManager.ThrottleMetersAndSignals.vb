' Computes and draws the trade throttle's direction, margin and choke meters, and decides which
' scanned symbols may become long or short throttle trades and how they are grouped into trade
' plans. AllowedThrottleSignals calls ThrottleTradeSymbol once per symbol for each priority
' letter, collects the accepted symbols, and then passes the lists through the group filter and
' the equity filter. CalculatePackTrades turns the long and short counts into a number of packs
' and a size for each pack. AddThrottleTrade records a trade in the keyed collection it is given.
' UpdateThrottleStatus and ThrottleTradeSymbol read mcolThrottleTrades, and every setting comes
' from the controls on moTradeThrottle.
Option Strict Off
Option Explicit On

Imports DravoNo
Imports VTBrokerageUI100
Imports EvveRen
Imports VTUtility100

Partial Public Class CTradePlanManager
	Implements DravoNo.ITradePlanManager
    Implements DravoNo.IOrderEventsNotify
    Implements DravoNo.IPositionEventsNotify
    Implements DravoNo.IOTDataNotify
    Implements DravoNo.IOTDataNotifyTicks
    Implements DravoNo.INSAnalyzeNotify


#Region " Declarations "
    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------

#End Region
#Region " Utility Methods "

    '-----------------------------------------------------------------------------------------
    'Update the direction, margin and choke meters of the trade throttle
    '-----------------------------------------------------------------------------------------
    Private Sub UpdateThrottleStatus()

        ' Walks the throttle trades that belong to the default broker and account. It adds up
        ' position margin by side, the funds held back by pending orders, and the choke distances,
        ' then scales these sums into bar positions on three meter controls. All accumulators
        ' start at zero on each call.
        Dim colLongOrders As List(Of DravoNo.IOrder)
        Dim oIOrder As DravoNo.IOrder
        Dim sOrderBroker As String
        Dim sOrderAccount As String
        Dim oPos As DravoNo.IPositionManager

        Dim dTotalLongFunds As Double
        Dim dTotalBP As Double
        Dim dPositionsValue As Double
        Dim dTotalLongMargin As Double
        Dim dTotalShortMargin As Double
        Dim dTotalMargin As Double
        Dim dMarginRatio As Double
        Dim dChokeAmount As Double

        Dim dLongChokeMax As Double
        Dim dShortChokeMax As Double
        Dim dChokeMax As Double

        Dim sngMaxChoke As Single
        Dim sngMinChoke As Single
        Dim sngChoke As Single

        Dim nLongCount As Integer
        Dim nShortCount As Integer

        ' There is nothing to draw when the throttle form does not exist or is hidden, so the loop
        ' and meter work are skipped.
        If moTradeThrottle Is Nothing Then
            Exit Sub
        End If
        If moTradeThrottle.Visible = False Then
            Exit Sub
        End If

        ' Only trades whose broker and account match the default broker's are counted further
        ' down.
        With goBrokerManager.DefaultBroker
            sOrderBroker = .Broker
        End With
        sOrderAccount = goBrokerManager.DefaultBroker.DefaultAccount.AccountName
        ' Long and short exposure are both taken as absolute values, so they add up rather than
        ' cancel. For example, long 30000 and short -10000 give 40000.
        dPositionsValue = Math.Abs(goBrokerManager.DefaultBroker.DefaultAccount.LongPositionsValue) + _
                          Math.Abs(goBrokerManager.DefaultBroker.DefaultAccount.ShortPositionsValue)

        ' Buying power for the meters is free buying power plus what is already committed. For
        ' example, 60000 current BP plus 40000 of positions gives 100000.
        dTotalBP = goBrokerManager.DefaultBroker.DefaultAccount.CurrentBP + dPositionsValue
        ' The limits are parsed from the label and button texts, so these texts must hold numbers.
        sngMaxChoke = CType(moTradeThrottle.lblMaxChoke.Text, Single)
        sngMinChoke = CType(moTradeThrottle.lblMinChoke.Text, Single)
        sngChoke = CType(moTradeThrottle.cmdChoke.Text, Single)
        ' The long maximum and short minimum both start at the current choke setting. The long bar
        ' can then only grow upward from that level, and the short bar can only grow downward from
        ' it.
        dShortChokeMax = sngChoke
        dLongChokeMax = sngChoke

        If Not (mcolThrottleTrades Is Nothing) Then
            For Each oTRade As TypeThrottleTrade In Me.mcolThrottleTrades.Values
                '-----------------------------------------------------------------------------------------
                'Broker, Account Tick Condition ... If the Filter has been specified ... test for it
                '-----------------------------------------------------------------------------------------
                If oTRade.sBroker = sOrderBroker AndAlso oTRade.sAccount = sOrderAccount Then
                    ' Looks up an open position for the trade's account and symbol. Nothing
                    ' returned means the trade has not been filled yet.
                    oPos = goBrokerManager.DefaultBroker.OpenPositionCollection.Position(oTRade.sAccount,
                                                                                       oTRade.oSymbol.sSymbol,
                                                                                       oTRade.oSymbol.sCountry,
                                                                                       oTRade.oSymbol.sExchange,
                                                                                       oTRade.oSymbol.nSymbolType)

                    '-----------------------------------------------------------------------------------------
                    'If there is no position, find all open orders for this symbol
                    '-----------------------------------------------------------------------------------------
                    If oPos Is Nothing Then
                        ' With no position, the trade counts as pending only if one of its orders
                        ' on this symbol is still live. Its funds needed are then added once,
                        ' because Exit For stops after the first live order.
                        colLongOrders = goBrokerManager.DefaultBroker.OpenOrderCollection.OrdersBySymbol(
                            oTRade.sAccount, oTRade.oSymbol.sSymbol, oTRade.oSymbol.sCountry,
                            oTRade.oSymbol.sExchange, oTRade.oSymbol.nSymbolType)

                        If Not colLongOrders Is Nothing Then
                            For Each oIOrder In colLongOrders
                                If COrderUtils.IsOrderLive(oIOrder.OrderEvent) Then
                                    dTotalLongFunds += Math.Abs(oTRade.dFundsNeeded)
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' With a filled position, the absolute position value adds to that side's
                        ' margin and raises the side count. The choke distance is taken only when
                        ' a last price is known.
                        If oTRade.bLong Then
                            dTotalLongMargin += Math.Abs(oPos.AllPositionsValue(moOTUtility, moDataManager))
                            nLongCount += 1
                            If oTRade.dLastPrice > 0 Then
                                If moTradeThrottle.mbChokeInPnts Then
                                    ' Long choke distance is the price above the choke stop. Last
                                    ' 50 with stop 48 gives 2 in points, or 2 * 100 / 50 = 4 in
                                    ' percent.
                                    dChokeAmount = (oTRade.dLastPrice - oTRade.dChokeStop)
                                Else
                                    dChokeAmount = (oTRade.dLastPrice - oTRade.dChokeStop) * 100 / oTRade.dLastPrice
                                End If
                            End If
                        Else
                            dTotalShortMargin += Math.Abs(oPos.AllPositionsValue(moOTUtility, moDataManager))
                            nShortCount += 1
                            If oTRade.dLastPrice > 0 Then
                                If moTradeThrottle.mbChokeInPnts Then
                                    ' Short choke distance is mirrored so that a price below the
                                    ' stop is positive. Last 50 with stop 52 gives 2 points, or
                                    ' -(50 - 52) * 100 / 50 = 4 percent.
                                    dChokeAmount = (oTRade.dChokeStop - oTRade.dLastPrice)
                                Else
                                    'multiply by -1 to accept it if it's higher than the choke percentage
                                    'the higher the number on the short side the more likely it is to be taken
                                    dChokeAmount = -(oTRade.dLastPrice - oTRade.dChokeStop) * 100 / oTRade.dLastPrice
                                End If
                            End If
                        End If

                        ' Sums the distances over filled trades so they can be averaged below. It
                        ' also tracks the highest and lowest distance for the two red choke bars.
                        dChokeMax += dChokeAmount

                        dLongChokeMax = Math.Max(dLongChokeMax, dChokeAmount)
                        dShortChokeMax = Math.Min(dShortChokeMax, dChokeAmount)
                    End If
                End If
            Next

            dTotalMargin = (dTotalLongMargin + dTotalShortMargin)
        End If

        ' Averages the choke distance over all filled trades. For example, distances 4, 2 and -3
        ' over three trades give 1.
        If nLongCount + nShortCount > 0 Then
            dChokeMax = dChokeMax / (nLongCount + nShortCount)
        End If

        Dim nMeterHeight As Integer
        Dim nTop As Integer
        Dim nHeight As Integer

        nMeterHeight = moTradeThrottle.ctlDirection.MeterHeight

        ' The direction meter splits its height by each side's share of margin. Long 30000 of a
        ' 40000 total on a 200-pixel meter gives a long bar 150 high at the top and a short bar 50
        ' high starting at 150.
        If nLongCount + nShortCount > 0 AndAlso dTotalMargin > 0 Then
            moTradeThrottle.ctlDirection.Value1Top = 0
            moTradeThrottle.ctlDirection.Value1Height = CInt(dTotalLongMargin / dTotalMargin * nMeterHeight)
            moTradeThrottle.ctlDirection.Value2Top = moTradeThrottle.ctlDirection.Value1Height
            moTradeThrottle.ctlDirection.Value2Height = nMeterHeight - moTradeThrottle.ctlDirection.Value1Height
        Else
            ' With no filled trades or no margin, both direction bars collapse to zero height at
            ' the bottom.
            moTradeThrottle.ctlDirection.Value1Top = nMeterHeight
            moTradeThrottle.ctlDirection.Value1Height = 0
            moTradeThrottle.ctlDirection.Value2Top = nMeterHeight
            moTradeThrottle.ctlDirection.Value2Height = 0
        End If

        nMeterHeight = moTradeThrottle.ctlMargin.MeterHeight

        'normal percentage of total BP that is in a live trade...same as actual charge BP
        'BUT Anticipated Buying Power used is always double this...so the max's may be off

        'Get the amount of margin we've used if we process all of the live open trades so far
        'Set the height of the meter used to record the margin in blue
        If dTotalBP > 0 Then
            ' Fraction of total buying power already tied up in positions. It stays 0 when there
            ' is no buying power.
            dMarginRatio = dPositionsValue / dTotalBP
        End If

        ' The max-margin label is read as a percent. A ratio 0.2 against a 50 limit fills 0.2 / 50
        ' * 100 = 0.4 of a 200-pixel meter, so the top is 120 and the height is 80. Math.Max keeps
        ' the top at 0 once the limit is passed.
        nTop = CInt(Math.Max(0, nMeterHeight * (1 - (dMarginRatio / CType(moTradeThrottle.lblMaxMargin.Text, Single) * 100))))
        moTradeThrottle.ctlMargin.Value1Top = nTop
        moTradeThrottle.ctlMargin.Value1Height = nMeterHeight - nTop

        If dTotalLongFunds > 0 Then
            'Get the amount of margin we've used if we process all of the live open trades so far
            '  Plus the long trades that we've already committed to
            If dTotalBP > 0 Then
                ' Adds the funds that pending live long orders would use on top of current
                ' positions. This draws the potential usage as a separate bar.
                dMarginRatio = (dTotalLongFunds + dPositionsValue) / dTotalBP
            End If

            'Set the height of the meter used to record the potential long trade margin in magenta
            nTop = CInt(Math.Max(0, nMeterHeight * (1 - (dMarginRatio / CType(moTradeThrottle.lblMaxMargin.Text, Single) * 100))))
            moTradeThrottle.ctlMargin.Value3Top = nTop
            moTradeThrottle.ctlMargin.Value3Height = nMeterHeight - nTop
        Else
            ' Without pending long funds, the potential bar is hidden at the bottom.
            moTradeThrottle.ctlMargin.Value3Top = nMeterHeight
            moTradeThrottle.ctlMargin.Value3Height = 0
        End If

        'Set the height of the meter used to record the total margin in red
        'even the live trades that have already reached their chokes
        If dTotalBP > 0 Then
            ' This bar uses positions value minus the filled margin counted above, on the same
            ' scale as the other two margin bars.
            dMarginRatio = (dPositionsValue - dTotalMargin) / dTotalBP
        End If
        nTop = CInt(Math.Max(0, nMeterHeight * (1 - (dMarginRatio / CType(moTradeThrottle.lblMaxMargin.Text, Single) * 100))))
        moTradeThrottle.ctlMargin.Value2Top = nTop
        moTradeThrottle.ctlMargin.Value2Height = nMeterHeight - nTop

        ' Marks the average choke distance on the choke meter, clamped between the min and max
        ' labels. With min -5, max 5 and an average of 2, (2 + 5) / 10 = 0.7, so the mark sits at
        ' 30 percent of the height from the top.
        nTop = CInt(moTradeThrottle.ctlChoke.MeterHeight *
                    (1 - Math.Max(0, Math.Min(1, (dChokeMax - sngMinChoke) / (sngMaxChoke - sngMinChoke)))))
        moTradeThrottle.ctlChoke.ExpectedValue = nTop

        ' Keeps the extreme distances inside the meter's range so that the bars cannot run past
        ' its ends.
        dLongChokeMax = Math.Min(dLongChokeMax, sngMaxChoke)
        dShortChokeMax = Math.Max(dShortChokeMax, sngMinChoke)

        ' The upper bar spans from the current choke level up to the highest distance. With min
        ' -5, max 5, choke 1 and highest 3 on a 100-pixel meter, the height is 100 * 2 / 10 = 20,
        ' and the top is 40 - 20 = 20.
        If nLongCount + nShortCount > 0 Then
            'In red if the result is positive
            nHeight = CInt(moTradeThrottle.ctlChoke.MeterHeight * (dLongChokeMax - sngChoke) / (sngMaxChoke - sngMinChoke))
            nTop = Math.Max(0, CInt(moTradeThrottle.ctlChoke.MeterHeight *
                       (1 - Math.Max(0, Math.Min(1, (sngChoke - sngMinChoke) / (sngMaxChoke - sngMinChoke))))) - nHeight)
        Else
            nTop = moTradeThrottle.ctlChoke.MeterHeight
            nHeight = 0
        End If

        moTradeThrottle.ctlChoke.Value1Top = nTop
        moTradeThrottle.ctlChoke.Value1Height = nHeight

        ' The lower bar starts at the current choke level and extends down by how far the lowest
        ' distance sits below it. With choke 1 and lowest -2 in the same example, the top is 40
        ' and the height is 30.
        If nLongCount + nShortCount > 0 Then
            'In red if the result is negative
            nTop = CInt(moTradeThrottle.ctlChoke.MeterHeight *
                        (1 - Math.Max(0, Math.Min(1, (sngChoke - sngMinChoke) / (sngMaxChoke - sngMinChoke)))))
            nHeight = CInt(moTradeThrottle.ctlChoke.MeterHeight * (sngChoke - dShortChokeMax) / (sngMaxChoke - sngMinChoke))
        Else
            ' With no filled trades, the lower bar is hidden at the bottom like the upper one.
            nTop = moTradeThrottle.ctlChoke.MeterHeight
            nHeight = 0
        End If

        moTradeThrottle.ctlChoke.Value2Top = nTop
        moTradeThrottle.ctlChoke.Value2Height = nHeight

        ' Shows the counts of filled long and short trades passed through localization.
        moTradeThrottle.lblLSStatus.Text = DravoNo.modLocalize.TL("L: " & nLongCount & "; S: " & nShortCount)

        If dTotalBP > 0 Then
            ' Used buying power is the filled margin over total buying power as a percent. 25000
            ' over 100000 shows 25. The form and meters are repainted only when buying power is
            ' positive.
            moTradeThrottle.lblMargin.Text = DravoNo.modLocalize.TL("Used BP: " & Math.Round(dTotalMargin / dTotalBP * 100, 2) & " %.")

            moTradeThrottle.Refresh()
            moTradeThrottle.ctlChoke.Refresh()
            moTradeThrottle.ctlDirection.Refresh()
            moTradeThrottle.ctlMargin.Refresh()
        End If

    End Sub

    '--------------------------------------------------------------------------------------------------------------
    ' Filter out the signals that are not selected
    '--------------------------------------------------------------------------------------------------------------
    Private Sub AllowedThrottleSignals(ByVal bLong As Boolean,
                                       ByVal bTradeList As Boolean,
                                       ByVal atSymbols() As DravoNo.tSymbol,
                                       ByRef anSignals() As DravoNo.enuSignals,
                                       ByRef anPatterns() As DravoNo.enuPatternDirection,
                                       ByRef abGroupConfirm() As Boolean,
                                       ByRef abEquityFilter() As Boolean,
                                       ByVal nPeriodicity As DravoNo.enuPeriodicity,
                                       ByVal nCompression As Short,
                                       ByRef colLongTrades As SortedList(Of Integer, DravoNo.tSymbol),
                                       ByRef nLongTrades As Integer,
                                       ByRef colShortTrades As SortedList(Of Integer, DravoNo.tSymbol),
                                       ByRef nShortTrades As Integer)

        ' Chooses the symbols for one side (bLong) and adds them to that side's sorted list, keyed
        ' by a running count. It then runs both lists through the group and equity filters and
        ' flags rejected symbols in the two ByRef Boolean arrays. It can also clear expired
        ' in-signals in anSignals.
        Dim bFindLast As Boolean
        Dim nLastSignalForming As Integer
        Dim nLastSignalDate As Short
        Dim nSignalBarsAgo As Integer
        Dim nLastSignalTime As Integer
        Dim nLastSignalPriceBarsAgo As Short
        Dim nLastSignalPending As Integer
        Dim nPriBarsAgo As Integer
        Dim sSignalType As String
        Dim nLastSignalType As DravoNo.enuSignals
        Dim nSignal As DravoNo.enuSignals

        Dim nPatternDirection As DravoNo.enuPatternDirection

        Dim nIndex As Integer

        Dim sAllowSignal As String
        Dim oAnlz As VTProcess100.CAnalyze
        Dim tSymbol As DravoNo.tSymbol
        Dim nBarsAgo As Integer
        Dim nCurSignal As DravoNo.enuSignals
        Dim nMaxThrottleBarCount As Integer

        '-----------------------------------------------------------------------------------------
        'Remove Signals that Have Expired
        '-----------------------------------------------------------------------------------------
        If bTradeList = False Then
            ' An empty bar limit leaves the maximum at 0, so any in-signal older than the current
            ' bar is cleared.
            If (moTradeThrottle.txtInBars.Text.Length <> 0) Then
                nMaxThrottleBarCount = CType(moTradeThrottle.txtInBars.Text, Integer)
            End If
            '-----------------------------------------------------------------------------------------
            'for each symbol...get the in signal information from the analyzer. If the count
            'is greater than the number of bars...remove the in signal. Only the Throttle has a 
            'max lookback period
            '-----------------------------------------------------------------------------------------
            For nIndex = 0 To atSymbols.Length - 1
                ' Only last-in signals expire. The analyzer for the symbol fills nSignalBarsAgo,
                ' which is compared with the limit from the form.
                If ((anSignals(nIndex) = DravoNo.enuSignals.LastInSignalLong) OrElse (anSignals(nIndex) = DravoNo.enuSignals.LastInSignalShort)) Then
                    oAnlz = VTProcess100.modMain.goAnalyzeServer.GetReference(atSymbols(nIndex).sSymbol, atSymbols(nIndex).sCountry, atSymbols(nIndex).sExchange, atSymbols(nIndex).nSymbolType, Nothing)
                    oAnlz.GetSignalInfo(nPeriodicity,
                        nCompression,
                        bFindLast,
                        nLastSignalForming,
                        nLastSignalDate,
                        nSignalBarsAgo,
                        nLastSignalTime,
                        nLastSignalPriceBarsAgo,
                        nLastSignalPending,
                        nPriBarsAgo,
                        sSignalType,
                        nLastSignalType,
                        nSignal)
                    ' Setting the signal to 0 means later signal checks for this symbol no longer
                    ' match any of the in-signal types.
                    If (nSignalBarsAgo > nMaxThrottleBarCount) Then
                        'If the in signal is longer ago than allowed, remove it
                        anSignals(nIndex) = 0
                    End If
                End If
            Next
        End If

        '-----------------------------------------------------------------------------------------
        'Loop through checkboxes in order specified in the Throttle's string
        '-----------------------------------------------------------------------------------------
        For nIndex = 0 To moTradeThrottle.Priority.Length - 1
            ' Each character of the priority string is one signal type, tried in order. The inner
            ' loop variable nBarsAgo is used here only as the symbol index.
            sAllowSignal = moTradeThrottle.Priority.Substring(nIndex, 1)
            For nBarsAgo = 0 To atSymbols.Length - 1
                nCurSignal = anSignals(nBarsAgo)
                nPatternDirection = anPatterns(nBarsAgo)
                tSymbol = atSymbols(nBarsAgo)
                '-----------------------------------------------------------------------------------------
                'Must be equity or future
                '-----------------------------------------------------------------------------------------
                If tSymbol.nSymbolType = DravoNo.enuSymbolType.Equity Or tSymbol.nSymbolType = DravoNo.enuSymbolType.Future Then
                    '-----------------------------------------------------------------------------------------
                    'Which side of the trade ... long or short?
                    '-----------------------------------------------------------------------------------------
                    If bLong Then
                        ' A trade list accepts every symbol on this side without signal tests.
                        ' Because of OrElse, ThrottleTradeSymbol and its already-traded check are
                        ' not reached in that case.
                        If bTradeList OrElse ThrottleTradeSymbol(True,
                                                                 tSymbol,
                                                                 nCurSignal,
                                                                 nPatternDirection,
                                                                 sAllowSignal,
                                                                 nPeriodicity,
                                                                 nCompression) Then
                            ' ContainsValue stops a symbol from being added twice across priority
                            ' passes, so the list follows the order of the first matching
                            ' priority. Keys stay consecutive from 0, which the filters rely on
                            ' when they index by count.
                            If Not colLongTrades.ContainsValue(tSymbol) Then
                                colLongTrades.Add(nLongTrades, tSymbol)
                                nLongTrades += 1
                            End If
                        End If
                    Else
                        If bTradeList OrElse ThrottleTradeSymbol(False,
                                                                 tSymbol,
                                                                 nCurSignal,
                                                                 nPatternDirection,
                                                                 sAllowSignal,
                                                                 nPeriodicity,
                                                                 nCompression) Then
                            If Not colShortTrades.ContainsValue(tSymbol) Then
                                colShortTrades.Add(nShortTrades, tSymbol)
                                ' Same running-key rule as the long list, applied to the short
                                ' side.
                                nShortTrades += 1
                            End If
                        End If
                    End If
                End If
            Next
            ' Without priority ordering, ThrottleTradeSymbol ignores the letter, so one pass
            ' covers every checked type. A trade list also needs only one pass.
            If moTradeThrottle.chkUsePriority.Checked = False Then
                Exit For
            End If
            If bTradeList Then
                Exit For
            End If

        Next
        '-----------------------------------------------------------------------------------------
        'To keep track of what symbols pass the group confirm and equity filter
        '-----------------------------------------------------------------------------------------
        ReDim abGroupConfirm(atSymbols.Length - 1)
        ' Both flag arrays are freshly sized to the symbol array and start all False. The long and
        ' short filter calls share them.
        ReDim abEquityFilter(atSymbols.Length - 1)
        '-----------------------------------------------------------------------------------------
        'Filter out the symbols that are in groups that don't all turn up in the same data
        '-----------------------------------------------------------------------------------------
        If Not bTradeList Then FilterThrottleGroupTrades(nLongTrades, colLongTrades, nLongTrades, colLongTrades, True, atSymbols, abGroupConfirm)
        FilterThrottleEquityTrades(nLongTrades, colLongTrades, nLongTrades, colLongTrades, True, atSymbols, abEquityFilter, nPeriodicity, nCompression)
        If Not bTradeList Then FilterThrottleGroupTrades(nShortTrades, colShortTrades, nShortTrades, colShortTrades, False, atSymbols, abGroupConfirm)
        FilterThrottleEquityTrades(nShortTrades, colShortTrades, nShortTrades, colShortTrades, False, atSymbols, abEquityFilter, nPeriodicity, nCompression)

    End Sub

    '------------------------------------------------------------------------------------------------------
    'If the option is checked, remove symbols in groups when not all members are ready to trade
    '------------------------------------------------------------------------------------------------------
    Private Sub FilterThrottleGroupTrades(ByVal nTradesIn As Integer,
                                          ByVal colTradesIn As SortedList(Of Integer, DravoNo.tSymbol),
                                          ByRef nTradesOut As Integer,
                                          ByRef colTradesOut As SortedList(Of Integer, DravoNo.tSymbol),
                                          ByVal bLong As Boolean,
                                          ByVal atSymbols() As DravoNo.tSymbol,
                                          ByRef abGroupConfirm() As Boolean)

        ' Keeps only trades whose group has more accepted members than the number set on the form,
        ' and flags the kept symbols in abGroupConfirm. It returns at once, leaving the lists and
        ' flags unchanged, when group confirmation is unchecked.
        Dim nMaxGroupSignals As Integer
        Dim colGroupCounts As SortedList(Of String, Integer)
        Dim nIndex1 As Integer
        Dim nIndex2 As Integer
        Dim sGroup As String

        '-----------------------------------------------------------------------------------------
        'if we are confirming the groups...get min number of signals required from throttle
        '-----------------------------------------------------------------------------------------
        If Not (moTradeThrottle.chkGroupConf.Checked) Then Exit Sub
        If (moTradeThrottle.txtGroupSignals.Text.Length <> 0) Then
            ' An empty field leaves the threshold at 0, so any group with at least one accepted
            ' member passes.
            nMaxGroupSignals = CType(moTradeThrottle.txtGroupSignals.Text, Integer)
        End If
        '-----------------------------------------------------------------------------------------
        'Create a list of groups and counts of symbols in that group
        '-----------------------------------------------------------------------------------------
        colGroupCounts = New SortedList(Of String, Integer)
        ' Counts accepted members per group. colTradesIn(nIndex1) looks up by key, which works
        ' because keys run from 0 to the count minus 1.
        For nIndex1 = 0 To nTradesIn - 1
            sGroup = colTradesIn(nIndex1).sGroup
            If colGroupCounts.ContainsKey(sGroup) Then
                colGroupCounts(sGroup) += 1
            Else
                colGroupCounts.Add(sGroup, 1)
            End If
        Next
        '-----------------------------------------------------------------------------------------
        'Loop through the trades, removing all where the count of members in a group are not
        'Reached the minimum
        '-----------------------------------------------------------------------------------------
        nTradesOut = 0
        colTradesOut = New SortedList(Of Integer, DravoNo.tSymbol)
        For nIndex1 = 0 To nTradesIn - 1
            sGroup = colTradesIn(nIndex1).sGroup
            ' A strictly greater test. With a threshold of 2, a group with 3 accepted symbols is
            ' kept, and one with 2 is dropped.
            If colGroupCounts(sGroup) > nMaxGroupSignals Then
                colTradesOut.Add(nTradesOut, colTradesIn(nIndex1))
                nTradesOut += 1
                For nIndex2 = 0 To atSymbols.Length - 1
                    ' Marks the position of the kept symbol in the full symbol array so the
                    ' display can show that it passed group confirmation.
                    If Object.Equals(colTradesIn(nIndex1), atSymbols(nIndex2)) Then
                        abGroupConfirm(nIndex2) = True
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub
    '------------------------------------------------------------------------------------------------------
    'Find equities that don't pass the min price, max b/a spread filters
    '------------------------------------------------------------------------------------------------------
    Private Sub FilterThrottleEquityTrades(ByVal nTradesIn As Integer,
                                          ByVal colTradesIn As SortedList(Of Integer, DravoNo.tSymbol),
                                          ByRef nTradesOut As Integer,
                                          ByRef colTradesOut As SortedList(Of Integer, DravoNo.tSymbol),
                                          ByVal bLong As Boolean,
                                          ByVal atSymbols() As DravoNo.tSymbol,
                                          ByRef abEquityFilter() As Boolean,
                                          ByVal nPeriodicity As DravoNo.enuPeriodicity,
                                          ByVal nCompression As Short)

        ' Drops equities whose last close is below the minimum short price (short side only) or
        ' whose bid/ask spread is too wide. It flags each dropped symbol in abEquityFilter.
        Dim nIndex1 As Integer
        Dim nIndex2 As Integer
        Dim tSymbol As DravoNo.tSymbol
        Dim oDP As DravoNo.CNSDPBase
        Dim bAdd As Boolean
        Dim dtThrottleDate As Date
        Dim dThrottleLastClose As Double
        Dim nThrottleVolume As Integer
        Dim oFeed As DravoNo.IOTRTData
        Dim dSpread As Double

        'If neither the min short price nor the max bid/ask spread filter is checked then return
        If moTradeThrottle.mbMinShortPrice = False AndAlso moTradeThrottle.mbMaxBidAskSpread = False Then Exit Sub

        ' When neither filter is enabled, the earlier exit leaves the lists untouched. Otherwise
        ' the output is rebuilt from index 0.
        nTradesOut = 0
        colTradesOut = New SortedList(Of Integer, DravoNo.tSymbol)
        '-----------------------------------------------------------------------------------------
        'Check every trade from the throttle
        '-----------------------------------------------------------------------------------------
        For nIndex1 = 0 To nTradesIn - 1
            tSymbol = colTradesIn(nIndex1)
            bAdd = True
            '-----------------------------------------------------------------------------------------
            'Only check equities
            '-----------------------------------------------------------------------------------------
            If tSymbol.nSymbolType = DravoNo.enuSymbolType.Equity Then
                '-----------------------------------------------------------------------------------------
                'Get the datapoint...if it's null skip the checks
                '-----------------------------------------------------------------------------------------
                oDP = moDataManager.GetDP(tSymbol.sSymbol, tSymbol.sCountry, tSymbol.sExchange, tSymbol.nSymbolType, nPeriodicity, nCompression)
                ' A symbol with no data or no bars skips the checks and is kept.
                If Not (oDP Is Nothing) AndAlso oDP.NumRec > 0 Then
                    '-----------------------------------------------------------------------------------------
                    'Get last price and date info
                    '-----------------------------------------------------------------------------------------
                    moDataManager.GetLastBarInfo(oDP,
                                          True,
                                          nThrottleVolume,
                                          dtThrottleDate,
                                          dThrottleLastClose)
                    ' A last close of zero or below skips both checks. This also keeps the percent
                    ' spread below from dividing by zero.
                    If dThrottleLastClose > 0 Then
                        '-----------------------------------------------------------------------------------------
                        'Check for min short price
                        '-----------------------------------------------------------------------------------------
                        If Not bLong AndAlso moTradeThrottle.mbMinShortPrice AndAlso
                            dThrottleLastClose < moTradeThrottle.mfMinShortPrice Then
                            bAdd = False
                        End If
                        '-----------------------------------------------------------------------------------------
                        'Check for max Bid/Ask Spread
                        '-----------------------------------------------------------------------------------------
                        If Not moOTUtility.SimMode AndAlso moTradeThrottle.mbMaxBidAskSpread Then
                            oFeed = moDataManager.GetDataObject(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
                            If Not (oFeed Is Nothing) Then
                                dSpread = Math.Abs(oFeed.GetRTFieldDouble(enuField.BestBid) - oFeed.GetRTFieldDouble(enuField.BestAsk))
                                If moTradeThrottle.mbMaxBidAskPercent Then
                                    If dSpread / dThrottleLastClose * 100 > moTradeThrottle.mfMaxBidAskSpread Then
                                        bAdd = False
                                    End If
                                Else
                                    If dSpread > moTradeThrottle.mfMaxBidAskSpread Then
                                        bAdd = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Passing trades keep their relative order under new consecutive keys. Failing ones
            ' are only recorded for the display.
            If bAdd Then
                colTradesOut.Add(nTradesOut, colTradesIn(nIndex1))
                nTradesOut += 1
            Else
                'Add the symbol to the list of non-passing symbols to be used in the display
                For nIndex2 = 0 To atSymbols.Length - 1
                    If Object.Equals(colTradesIn(nIndex1), atSymbols(nIndex2)) Then
                        abEquityFilter(nIndex2) = True
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub

    '--------------------------------------------------------------------------------------------------------------
    ' Calculate the number of trades to pack into each trade plan. 
    ' Say you are set for 2:1, and you have 3 valid longs. You can fit 
    ' into one trade plan the following
    ' 3 longs and 1.5 shorts. So you have a shortfall 0.5 of a short. 
    ' Now say you can't fit in .5 of a short into the trade plan. 
    ' In that case you'll want to use 4 longs and 2 shorts per trade plan. 
    ' This will give you 1 trade plan to work with.
    '--------------------------------------------------------------------------------------------------------------
    Private Function CalculatePackTrades(ByVal nLongTrades As Integer,
                                         ByVal nShortTrades As Integer,
                                         ByVal bTradeList As Boolean,
                                         ByRef nNumPackTrades As Integer,
                                         ByRef nTradesInPack As Integer,
                                         ByRef nLongsInPack As Integer) As Boolean
        '-----------------------------------------------------------------------------------------
        'Calculate the ratio unless "let throttle decide" option is selected
        '-----------------------------------------------------------------------------------------
        If moTradeThrottle.chkAny.Checked Then
            ' With "let throttle decide" checked, the ratio slider is set from the actual counts.
            ' It goes to 6 when there are no shorts and 0 when there are no longs, otherwise by
            ' the long-to-short ratio.
            If nShortTrades = 0 Then
                moTradeThrottle.trkLSRatio.Value = 6
            ElseIf nLongTrades = 0 Then
                moTradeThrottle.trkLSRatio.Value = 0
            Else
                'Check the ratio every time
                Select Case CType(nLongTrades / nShortTrades, Single)
                    Case Is >= 3
                        moTradeThrottle.trkLSRatio.Value = 5
                    Case Is >= 2
                        moTradeThrottle.trkLSRatio.Value = 4
                    Case Is <= 1 / 3
                        moTradeThrottle.trkLSRatio.Value = 1
                    Case Is <= 1 / 2
                        moTradeThrottle.trkLSRatio.Value = 2
                    Case Else
                        moTradeThrottle.trkLSRatio.Value = 3
                End Select
            End If

            If bTradeList Then
                ' For a trade list, CInt rounds halves to even. 5 longs give 2 per pack and 3
                ' longs give 2, with a pack size of twice the long count.
                nLongsInPack = CInt(nLongTrades / 2)
                nTradesInPack = nLongTrades * 2
                nNumPackTrades = 1
            Else
                ' Otherwise all longs and shorts go into a single pack.
                nLongsInPack = nLongTrades
                nTradesInPack = nLongTrades + nShortTrades
                nNumPackTrades = 1
            End If
        Else
            '-----------------------------------------------------------------------------------------
            'Otherwise look at it from the longs point of view
            '-----------------------------------------------------------------------------------------
            Select Case moTradeThrottle.trkLSRatio.Value
                ' Each slider step fixes how many longs and shorts make up one pack. The pack
                ' count is limited by whichever side runs out first.
                Case 6
                    nNumPackTrades = nLongTrades
                    nTradesInPack = 1
                    nLongsInPack = 1
                Case 5
                    ' At 3 longs to 1 short, 7 longs and 2 shorts give Min(Floor(7/3), 2) = 2
                    ' packs of 4 trades.
                    nNumPackTrades = CInt(Math.Min(Math.Floor(nLongTrades / 3), nShortTrades))
                    nTradesInPack = 4
                    nLongsInPack = 3
                Case 4
                    nNumPackTrades = CInt(Math.Min(Math.Floor(nLongTrades / 2), nShortTrades))
                    nTradesInPack = 3
                    nLongsInPack = 2
                Case 3
                    nNumPackTrades = Math.Min(nLongTrades, nShortTrades)
                    nTradesInPack = 2
                    nLongsInPack = 1
                Case 2
                    ' At 1 long to 2 shorts, 3 longs and 5 shorts give Min(3, Floor(5/2)) = 2
                    ' packs of 3 trades.
                    nNumPackTrades = CInt(Math.Min(nLongTrades, Math.Floor(nShortTrades / 2)))
                    nTradesInPack = 3
                    nLongsInPack = 1
                Case 1
                    nNumPackTrades = CInt(Math.Min(nLongTrades, Math.Floor(nShortTrades / 3)))
                    nTradesInPack = 4
                    nLongsInPack = 1
                Case 0
                    nNumPackTrades = nShortTrades
                    nTradesInPack = 1
                    nLongsInPack = 0
            End Select
        End If

        ' True only when at least one pack can be built.
        CalculatePackTrades = (nNumPackTrades > 0)
    End Function

    ''' <summary>
    ''' Builds a throttle trade from the order details and adds it under sKey. A potential trade is
    ''' stored without raising the side counts and without a choke stop.
    ''' </summary>
    Private Sub AddThrottleTrade(ByVal sBroker As String,
                                 ByVal sAccountName As String,
                                 ByVal tSymbol As DravoNo.tSymbol,
                                 ByVal oDP As DravoNo.CNSDPBase,
                                 ByVal nPeriodicity As enuPeriodicity,
                                 ByVal nCompression As Short,
                                 ByVal sThrottleID As String,
                                 ByVal nQuantity As Integer,
                                 ByVal dLastClose As Double,
                                 ByVal oOrder As enuOrderAction,
                                 ByVal dFundsNeeded As Double,
                                 ByVal dMargin As Double,
                                 ByVal sKey As String,
                                 ByVal bPotential As Boolean,
                                 ByRef colTrades As SortedList(Of String, DravoNo.TypeThrottleTrade),
                                 ByRef nLong As Integer,
                                 ByRef nShort As Integer)
        Dim oTrade As TypeThrottleTrade
        oTrade = New TypeThrottleTrade
        oTrade.sBroker = sBroker
        oTrade.sAccount = sAccountName
        oTrade.oSymbol = tSymbol
        oTrade.nPeriodicity = nPeriodicity
        oTrade.nCompression = nCompression
        oTrade.sThrottleID = sThrottleID
        oTrade.nQuantity = nQuantity
        oTrade.dLastPrice = dLastClose
        oTrade.dFundsNeeded = dFundsNeeded
        oTrade.dMargin = dMargin
        ' A Buy makes the trade long. Any other order action makes it short.
        If oOrder = enuOrderAction.Buy Then
            oTrade.bLong = True
            If Not bPotential Then
                nLong += 1
            End If
        Else
            oTrade.bLong = False
            If Not bPotential Then
                nShort += 1
            End If
        End If

        'Dont calculate a choke stop if this is a potential scenario
        If Not bPotential Then SetChokeStop(oDP, oTrade)
        ' The first trade stored under a key is kept, and later ones with the same key are not
        ' added. The side counters above have already been raised by then.
        If Not colTrades.ContainsKey(sKey) Then
            colTrades.Add(sKey, oTrade)
        End If
    End Sub

    ''' <summary>
    ''' Decides whether a symbol's signal or chart pattern qualifies it for one side. It applies the
    ''' checked signal types, the priority letter, and the require-signal and require-pattern
    ''' options.
    ''' </summary>
    Private Function ThrottleTradeSymbol(ByVal bLong As Boolean,
                                         ByVal tSymbol As DravoNo.tSymbol,
                                         ByVal nSignal As enuSignals,
                                         ByVal nPattern As enuPatternDirection,
                                         ByVal sAllowSignal As String,
                                         ByVal nPeriodicity As DravoNo.enuPeriodicity,
                                         ByVal nCompression As Short) As Boolean
        Dim bResult As Boolean
        Dim sKey As String

        ' The key is built from the default broker, account and symbol fields, so a symbol already
        ' traded on this account is rejected before any signal test.
        sKey = CTradePlanUtils.CreateKey(goBrokerManager.DefaultBroker.Broker,
                                         goBrokerManager.DefaultBroker.DefaultAccount.AccountName,
                                         tSymbol.sSymbol,
                                         tSymbol.sCountry,
                                         tSymbol.sExchange,
                                         tSymbol.nSymbolType)
        'If the symbol is already in the list it shouldn't go through again
        If (mcolThrottleTrades IsNot Nothing AndAlso mcolThrottleTrades.ContainsKey(sKey)) Then
            Return False
        End If
        '-----------------------------------------------------------------------------------------
        'Ensure that the symbol should be considered for trding based on signal type and enum
        'which is in the DB
        '-----------------------------------------------------------------------------------------
        If moTradeThrottle.chkUsePriority.Checked = True Then
            Select Case sAllowSignal
                Case "F"
                    If moTradeThrottle.chkFormingSignal.Checked Then
                        bResult = IIf(bLong, (nSignal = enuSignals.FormingSignalLong), (nSignal = enuSignals.FormingSignalShort))
                    End If
                Case "N"
                    If moTradeThrottle.chkNewSignal.Checked Then
                        bResult = IIf(bLong, (nSignal = enuSignals.NewSignalLong), (nSignal = enuSignals.NewSignalShort))
                    End If
                Case "R"
                    If (moTradeThrottle.chkReinforcingSignal.Checked) Then
                        bResult = IIf(bLong, (nSignal = enuSignals.ReinforcingSignalLong), (nSignal = enuSignals.ReinforcingSignalShort))
                    End If
                Case "I"
                    If moTradeThrottle.chkInSignal.Checked Then
                        bResult = IIf(bLong, (nSignal = enuSignals.LastInSignalLong), (nSignal = enuSignals.LastInSignalShort))
                    End If
                Case "C"
                    If moTradeThrottle.chkPattern.Checked Then
                        bResult = IIf(bLong, (nPattern = enuPatternDirection.Up), (nPattern = enuPatternDirection.Down))
                    End If
            End Select
        Else
            '-----------------------------------------------------------------------------------------
            'If the checkbox is checked then the corresponding signal type is valid for trading
            '-----------------------------------------------------------------------------------------
            If moTradeThrottle.chkFormingSignal.Checked Then
                ' Without priority, the checked types are tried in turn until one matches the
                ' side: a long signal or up pattern for longs, a short signal or down pattern for
                ' shorts.
                bResult = IIf(bLong, (nSignal = enuSignals.FormingSignalLong), (nSignal = enuSignals.FormingSignalShort))
            End If
            If bResult = False AndAlso moTradeThrottle.chkNewSignal.Checked Then
                bResult = IIf(bLong, (nSignal = enuSignals.NewSignalLong), (nSignal = enuSignals.NewSignalShort))
            End If
            If bResult = False AndAlso moTradeThrottle.chkReinforcingSignal.Checked Then
                bResult = IIf(bLong, (nSignal = enuSignals.ReinforcingSignalLong), (nSignal = enuSignals.ReinforcingSignalShort))
            End If
            If bResult = False AndAlso moTradeThrottle.chkInSignal.Checked Then
                bResult = IIf(bLong, (nSignal = enuSignals.LastInSignalLong), (nSignal = enuSignals.LastInSignalShort))
            End If
            If bResult = False AndAlso moTradeThrottle.chkPattern.Checked Then
                bResult = IIf(bLong, (nPattern = enuPatternDirection.Up), (nPattern = enuPatternDirection.Down))
            End If
        End If

        If bResult = False Then Return False

        ' Require signal rejects a symbol accepted only through its pattern. One of the four
        ' side-matching signal types must be present.
        If moTradeThrottle.chkRequireSignal.Checked Then
            If bLong Then
                bResult = (nSignal = enuSignals.FormingSignalLong OrElse
                            nSignal = enuSignals.NewSignalLong OrElse
                            nSignal = enuSignals.ReinforcingSignalLong OrElse
                            nSignal = enuSignals.LastInSignalLong)
            Else
                bResult = (nSignal = enuSignals.FormingSignalShort OrElse
                            nSignal = enuSignals.NewSignalShort OrElse
                            nSignal = enuSignals.ReinforcingSignalShort OrElse
                            nSignal = enuSignals.LastInSignalShort)
            End If
        End If
        If bResult = False Then Return False

        ' Require pattern replaces the result with the pattern test. A matching signal alone is
        ' then not enough unless the pattern points the same way.
        If moTradeThrottle.chkRequirePattern.Checked Then
            bResult = IIf(bLong, (nPattern = enuPatternDirection.Up), (nPattern = enuPatternDirection.Down))
        End If

        Return bResult
    End Function

#End Region

End Class
