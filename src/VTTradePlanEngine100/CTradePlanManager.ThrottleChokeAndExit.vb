' Recalculates, applies and enforces the trade throttle's choke stops, and drives the throttle's
' exit, chart and basket actions. The choke button handler zeroes and recomputes the stop of each
' default broker and account trade through SetChokeStop, which picks a reference price and a
' signed distance by symbol type, and ApplyChokeStop, which decides whether the new stop replaces
' the old one. NotifyThrottleChokeTrades checks one keyed trade: it drops the trade when neither a
' position nor a live order remains, refreshes its last price and stop, and closes the whole
' position once price crosses the stop. All of these share mcolThrottleTrades, keyed by CreateKey,
' and read their settings from moTradeThrottle's trailing, tick and points flags and its choke
' value text. The exit handlers build the potential trade list shown by the form and confirm
' closing, and basket forms are kept in mcolFrmTradeBasket until they close.
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTBrokerageUI100
Imports EvveRen
Imports VTUtility100

Partial Public Class CTradePlanManager
    Implements ITradePlanManager

#Region "Constants"

#End Region  'Constants

#Region "Key Events"

#Region "Trade Throttle Key Events"

    ''' <summary>
    ''' Handles when the choke button is clicked from the trade throttle form.
    ''' This event is resposible for iterating over the global collection of 
    ''' trades in the trade throttle and resetting their choke stops.
    ''' </summary>
    Private Sub moTradeThrottle_OnChokeThrottle() Handles moTradeThrottle.OnChokeThrottle

        ' Filled by the exception filter with native stack text, which the catch block appends to
        ' the logged managed stack.
        Dim sStack As String = String.Empty

        Try

            ' With no throttle trades there is nothing to recalculate, and the method returns
            ' before UpdateThrottleStatus is reached.
            If IsNothing(mcolThrottleTrades) OrElse mcolThrottleTrades.Count = 0 Then
                Exit Sub
            End If

            Dim nThrottle As Integer
            Dim oDP As CNSDPBase
            Dim sKey As String
            Dim sChokeType As String
            Dim sChokeUnit As String
            Dim sChokeTime As String
            Dim sChokeValue As String
            Dim tThrottleTrade As TypeThrottleTrade
            Dim dPrevStop As Double

            ' These labels only describe the current form settings in the log header; SetChokeStop
            ' builds the same labels again for its own per-trade lines.
            sChokeTime = IIf(moTradeThrottle.mbTickChoke, "Ticks", "Bar Close")
            sChokeType = IIf(moTradeThrottle.mbTrailingChoke, "Trailing (" & sChokeTime & ")", "Fixed")
            sChokeUnit = IIf(moTradeThrottle.mbChokeInPnts, "Points", "Percent")
            ' The choke value is kept as text here; SetChokeStop converts it with CSng, so text
            ' that cannot be converted raises an exception there.
            sChokeValue = moTradeThrottle.cmdChoke.Text

            LogTradeThrottle(String.Format("--- Choke Trade Throttle; Type: {0}, Unit: {1}, Choke Value: {2}.", sChokeType, sChokeUnit, sChokeValue), True, THROTTLE_CHOKE_LOG)

            'loop through each trade in the global collection of trades in the throttle
            For nThrottle = 0 To mcolThrottleTrades.Count - 1

                ' Trades are visited by position in the Values list; writing back under an
                ' existing key does not change the count, so the index range stays valid.
                tThrottleTrade = mcolThrottleTrades.Values(nThrottle)

                'only fire the event for the current default broker
                With tThrottleTrade

                    ' Only trades stored for the current default broker and its default account
                    ' are recalculated; the others keep their stops.
                    If .sBroker = goBrokerManager.DefaultBroker.Broker AndAlso .sAccount = goBrokerManager.DefaultBroker.DefaultAccount.AccountName Then

                        ' Zeroing the stop before recalculation changes two rules: the per-bar
                        ' guard in SetChokeStop no longer skips, and ApplyChokeStop accepts any
                        ' value even for a trailing stop. For example, a long trailing stop at 98
                        ' may move down to 97 if the choke distance was widened.
                        dPrevStop = tThrottleTrade.dChokeStop
                        .dChokeStop = 0                        '### Force an update

                        ' The data object matches the trade's own symbol, periodicity and
                        ' compression; if none is found, SetChokeStop returns at once and the stop
                        ' is not recalculated.
                        oDP = moDataManager.GetDP(.oSymbol.sSymbol, .oSymbol.sCountry, .oSymbol.sExchange, .oSymbol.nSymbolType, .nPeriodicity, .nCompression)
                        SetChokeStop(oDP, tThrottleTrade)
                        ' A stop that could not be recalculated keeps its previous value.
                        If tThrottleTrade.dChokeStop = 0 Then tThrottleTrade.dChokeStop = dPrevStop

                        ' The key is rebuilt from the trade, and the entry is written back only if
                        ' that key already exists, so this loop never adds new entries.
                        sKey = CreateKey(tThrottleTrade)
                        If mcolThrottleTrades.ContainsKey(sKey) Then
                            mcolThrottleTrades(sKey) = tThrottleTrade
                        End If

                    End If

                End With

            Next

            'Update the status of the throttle in case there were not yet any throttle trades and now there are
            UpdateThrottleStatus()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            ' The final True argument is passed by every throttle handler in this class;
            ' DisplayBasketUI passes False.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Set choke stop for throttle trades
    ''' </summary>
    ''' <param name="tTrade">passed by reference for efficiency.</param>
    Private Sub SetChokeStop(ByVal oDP As CNSDPBase, ByRef tTrade As TypeThrottleTrade)

        ' Without bar data no reference price can be found, so the trade and its stop stay as they
        ' are.
        If IsNothing(oDP) Then
            Exit Sub
        End If

        Dim nDelta As Double
        Dim dtLastBar As DateTime
        Dim dLastValue As Double
        Dim nLastRec As Integer
        Dim bSimMode As Boolean

        ' Simulated data changes which branch supplies the reference price below.
        bSimMode = (goGlobals.Mode = enuMode.SimData)

        ' The first branch covers fixed stops in sim mode with either timing, and fixed tick stops
        ' live; these use the trade's stored last price, or the last bar when none is stored yet.
        ' Trailing stops, and fixed bar-close stops live, take the else branch and read the bar
        ' before the last record.
        If Not moTradeThrottle.mbTrailingChoke AndAlso _
           IIf(bSimMode, True, moTradeThrottle.mbTickChoke) Then

            'only set the choke stop once for the tick or bar close choke stop
            'when the user has selected fixed

            If tTrade.dLastPrice = 0 Then
                ' If the data object holds no records, dLastValue and dtLastBar keep their default
                ' values of zero and the minimum date.
                If Not IsNothing(oDP) AndAlso oDP.NumRec > 0 Then
                    moDataManager.GetLastBarInfo(oDP, True, nLastRec, dtLastBar, dLastValue)
                End If
            Else
                ' The time stamp comes from the local clock in sim mode and from goGlobals.OT_Now
                ' otherwise; it feeds the per-bar guard below.
                dtLastBar = IIf(bSimMode, Now, goGlobals.OT_Now)
                dLastValue = tTrade.dLastPrice
            End If

        Else

            ' A last record of zero or less returns early because the lines below read record
            ' nLastRec - 1; with nLastRec = 1 they read record 0.
            nLastRec = CTradePlanUtils.GetLastRec(oDP)
            If nLastRec <= 0 Then
                Exit Sub
            End If

            ' The last bar's date is the time stamp, while its price comes from the bar before it.
            dtLastBar = oDP.Date(nLastRec)

            ' Live trailing tick stops trail the previous bar's extreme in the trade's favour. For
            ' a long trade with a previous high of 102 and a 2 point choke, the candidate stop is
            ' 100.
            If moTradeThrottle.mbTrailingChoke AndAlso moTradeThrottle.mbTickChoke AndAlso Not bSimMode Then

                dLastValue = IIf(tTrade.bLong, oDP.High(nLastRec - 1), oDP.Low(nLastRec - 1))

            Else

                ' Live, the previous bar's close is used; in sim mode it is used only when no last
                ' price has been stored on the trade.
                If Not bSimMode OrElse tTrade.dLastPrice = 0 Then
                    dLastValue = oDP.Close(nLastRec - 1)
                Else
                    dLastValue = tTrade.dLastPrice
                End If

            End If

        End If

        'if choke stop has already been set for this bar, don't set it again unless tick choke is selected
        If tTrade.dChokeStop <> 0 AndAlso Not moTradeThrottle.mbTickChoke AndAlso tTrade.dChokeUpdate >= dtLastBar Then
            ' Bar-close stops that are already set are recalculated at most once per bar: with
            ' dChokeUpdate at 10:05 and a last bar at 10:05 this returns, and a new bar at 10:10
            ' lets it continue. Tick stops and unset stops always continue.
            Exit Sub
        Else
            ' The update time is recorded before the stop is applied, so it advances even when
            ' ApplyChokeStop rejects the value or the symbol type is unsupported.
            tTrade.dChokeUpdate = dtLastBar
        End If

        Dim sChokeType As String
        Dim sChokeUnit As String
        Dim sChokeTime As String
        Dim sChokeValue As String

        sChokeTime = IIf(moTradeThrottle.mbTickChoke, "Ticks", "Bar Close")
        sChokeType = IIf(moTradeThrottle.mbTrailingChoke, "Trailing (" & sChokeTime & ")", "Fixed")
        sChokeUnit = IIf(moTradeThrottle.mbChokeInPnts, "Points", "Percent")
        sChokeValue = moTradeThrottle.cmdChoke.Text

        'for crypto, choke price is in points, but set choke stop in percent when percent is used for chokeing
        '   choke price must be points or percent
        If tTrade.oSymbol.nSymbolType = enuSymbolType.CryptoCFD Then

            ' The distance is negative for long trades so the stop lies below the price, and
            ' positive for short trades. Points: long at 100 with a choke of 5 gives a stop of 95.
            ' Percent: long at 50000 with 2 gives a distance of -1000 and a stop of 49000.
            If moTradeThrottle.mbChokeInPnts Then
                nDelta = CSng(sChokeValue) * IIf(tTrade.bLong, -1, 1)
            Else
                nDelta = dLastValue * CSng(sChokeValue) / 100 * IIf(tTrade.bLong, -1, 1)
            End If

            ' A line is logged only when ApplyChokeStop reports that the stored stop actually
            ' changed.
            If ApplyChokeStop(tTrade, dLastValue + nDelta) Then
                LogTradeThrottle(String.Format("{0}, {1}: Updated choke stop to {2}; Last: {3}, Type: {4}, Unit: {5}, Choke Value: {6}, Periodicity: {7}, Compression: {8}.",
                                               tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, tTrade.dChokeStop, dLastValue, sChokeType, sChokeUnit, sChokeValue, oDP.Periodicity.ToString, oDP.Compression), False, THROTTLE_CHOKE_LOG)
            End If

        ElseIf tTrade.oSymbol.nSymbolType = enuSymbolType.FutureCFD Then

            ' Points for futures work the same way as for crypto: the choke value is added to or
            ' subtracted from the reference price.
            If moTradeThrottle.mbChokeInPnts Then
                nDelta = CSng(sChokeValue) * IIf(tTrade.bLong, -1, 1)
                If ApplyChokeStop(tTrade, dLastValue + nDelta) Then
                    LogTradeThrottle(String.Format("{0}, {1}: Updated choke stop to {2}; Last: {3}, Type: {4}, Unit: {5}, Choke Value: {6}, Periodicity: {7}, Compression: {8}.",
                                                   tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, tTrade.dChokeStop, dLastValue, sChokeType, sChokeUnit, sChokeValue, oDP.Periodicity.ToString, oDP.Compression), False, THROTTLE_CHOKE_LOG)
                End If
            Else
                ' A percent choke for futures needs the contract's margin and price factor, so it
                ' cannot be computed without ProfitData.
                If Not IsNothing(oDP) AndAlso Not IsNothing(oDP.ProfitData) Then
                    ' The percent is taken of the margin expressed in price units. With a margin
                    ' of 5000, a price factor of 50 and a choke of 10, the distance is 5000 / 50 *
                    ' 10 / 100 = 10, so a long trade at 4000 gets a stop of 3990.
                    nDelta = oDP.ProfitData.Margin / oDP.ProfitData.PriceFactor * CType(moTradeThrottle.cmdChoke.Text, Single) / 100 * IIf(tTrade.bLong, -1, 1)

                    If ApplyChokeStop(tTrade, dLastValue + nDelta) Then
                        LogTradeThrottle(String.Format("{0}, {1}: Updated choke stop to {2}; Last: {3}, Type: {4}, Unit: {5}, Choke Value: {6}, Periodicity: {7}, Compression: {8}.",
                                                       tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, tTrade.dChokeStop, dLastValue, sChokeType, sChokeUnit, sChokeValue, oDP.Periodicity.ToString, oDP.Compression), False, THROTTLE_CHOKE_LOG)
                    End If
                Else
                    ' On this path the stop is left unchanged, and the choke button handler
                    ' restores its previous value.
                    LogTradeThrottle(String.Format("{0}, {1}: Failed to update choke stop. oDP is nothing, or oDP.ProfitData is nothing.",
                                                   tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange), False, THROTTLE_CHOKE_LOG)
                End If
            End If

        Else
            ' Only CryptoCFD and FutureCFD symbol types get a choke stop; any other type, such as
            ' Stock, keeps its current stop, and only the log records the failure.
            LogTradeThrottle(String.Format("{0}, {1}: Failed to update choke stop. Symbol type is not supported.",
                                           tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange), False, THROTTLE_CHOKE_LOG)
        End If

    End Sub

    ''' <summary>
    ''' Set new choke value if the stop is not yet set or is a trailing stop
    ''' </summary>
    ''' <param name="tTrade"></param>
    ''' <param name="dNewValue"></param>
    ''' <returns>True if choke stop value changed</returns>
    ''' <remarks></remarks>
    Private Function ApplyChokeStop(ByRef tTrade As TypeThrottleTrade, ByVal dNewValue As Double) As Boolean

        ' Returns True when the stored stop was replaced, and SetChokeStop logs only in that case.
        Dim bChange As Boolean

        ' An unset stop is always replaced. A trailing stop only moves in the trade's favour: a
        ' long stop rises and a short stop falls. A fixed stop is always overwritten. For example,
        ' a short trailing stop at 105 rejects 107 and accepts 104, and an equal value counts as
        ' no change.
        If tTrade.dChokeStop = 0 Then
            bChange = True
        ElseIf moTradeThrottle.mbTrailingChoke Then
            If tTrade.bLong Then
                bChange = tTrade.dChokeStop < dNewValue
            Else
                bChange = tTrade.dChokeStop > dNewValue
            End If
        Else
            bChange = True
        End If

        If bChange Then
            tTrade.dChokeStop = dNewValue
        End If

        Return bChange

    End Function

    ''' <summary>
    ''' Routine to flag when choke violation has occured for trades specific to
    ''' the sent parameters.
    ''' </summary>
    ''' <param name="sAccount">string account info</param>
    ''' <param name="sSymbol">string trades underlying symbol</param>
    ''' <param name="sCountry">string country info</param>
    ''' <param name="sExchange">string symbols exchange</param>
    ''' <param name="nSymbolType">long symbol type enum</param>
    Private Sub NotifyThrottleChokeTrades(ByVal sAccount As String, _
                                          ByVal sSymbol As String, _
                                          ByVal sCountry As String, _
                                          ByVal sExchange As String, _
                                          ByVal nSymbolType As enuSymbolType)

        ' Both the trade collection and the throttle form must exist, since their state and
        ' settings are read below.
        If IsNothing(mcolThrottleTrades) Then Exit Sub

        If IsNothing(moTradeThrottle) Then Exit Sub

        Dim oDP As CNSDPBase
        ' The key is built with the default broker's name, so only trades stored under that broker
        ' can be found here.
        Dim sBroker As String = goBrokerManager.DefaultBroker.Broker
        Dim sThrottleKey As String = CTradePlanUtils.CreateKey(sBroker, sAccount, sSymbol, sCountry, sExchange, nSymbolType)
        Dim tCurTrade As TypeThrottleTrade
        Dim nQuantity As Integer
        Dim bOpenOrder As Boolean
        Dim colOpenOrders As List(Of IOrder)
        Dim dLast As Double
        Dim dtLast As DateTime
        Dim nLastRec As Integer
        Dim sOrderKey As String
        Dim nCheckType As Integer
        Dim oOrder As IOrder
        Dim oPosition As IPosition
        Dim oPositionMgr As IPositionManager

        'check to see if the trade is sill even in the throttle
        If mcolThrottleTrades.ContainsKey(sThrottleKey) Then

            ' The trade is updated as a local variable and stored back under the same key once its
            ' position has been found.
            tCurTrade = mcolThrottleTrades.Item(sThrottleKey)

            'verify that a position/order exists that matches the throttle request
            'check positions first
            If goBrokerManager.DefaultBroker.OpenPositionCollection.ContainsPosition(tCurTrade.sAccount, tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType) Then

                ' The position is fetched through moClient after being found through the default
                ' broker's collection; if either lookup returns Nothing, the trade is left
                ' unchanged.
                oPositionMgr = moClient.OpenPositionCollection.Position(tCurTrade.sAccount, tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType)

                If Not IsNothing(oPositionMgr) Then

                    ' The position's lookup uses the method's symbol and type arguments, which
                    ' match the trade because they built its key.
                    oPosition = oPositionMgr.Position(sSymbol, nSymbolType)

                    If Not IsNothing(oPosition) Then

                        ' This bar data uses the position's periodicity and compression rather
                        ' than the trade's, unlike the choke button handler.
                        oDP = moDataManager.GetDP(tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType, oPosition.Periodicity, oPosition.Compression)

                        If Not IsNothing(oDP) Then
                            If oDP.NumRec > 0 Then
                                ' A stop is recalculated only when a positive last price was read
                                ' and the stop is either trailing or not yet set; a fixed stop is
                                ' set once and then left alone here.
                                moDataManager.GetLastBarInfo(oDP, True, nLastRec, dtLast, dLast)
                                If dLast > 0 Then
                                    If moTradeThrottle.mbTrailingChoke OrElse tCurTrade.dChokeStop = 0 Then nCheckType = 1
                                End If
                            End If
                            ' The stored last price is updated whenever a positive value was read,
                            ' whether or not the stop is recalculated.
                            If dLast > 0 Then tCurTrade.dLastPrice = dLast
                        End If

                        ' SetChokeStop now sees this fresh last price, so a fixed stop in the
                        ' first branch there is based on it.
                        If nCheckType = 1 Then SetChokeStop(oDP, tCurTrade)

                    End If

                    'update the choke stop, porb fired form an event
                    mcolThrottleTrades(sThrottleKey) = tCurTrade

                End If

            Else 'positions do not exist, so check orders
                ' With no position, the trade stays in the throttle only while it has a live
                ' order.
                colOpenOrders = goBrokerManager.DefaultBroker.OpenOrderCollection.OrdersBySymbol(tCurTrade.sAccount, tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType)

                'orders by sym are not enough since underlyer string for stock, options, and futures can be different
                If colOpenOrders Is Nothing OrElse colOpenOrders.Count = 0 Then
                    ' The lookup by underlyer is used only when the lookup by symbol found
                    ' nothing.
                    colOpenOrders = goBrokerManager.DefaultBroker.OpenOrderCollection.OrdersByUnderlyer(tCurTrade.sAccount, tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType)
                End If

                'look for and live orders that match
                If Not IsNothing(colOpenOrders) Then
                    ' One live order is enough to keep the trade, so the loop stops at the first
                    ' one.
                    For Each oOrder In colOpenOrders
                        'if there is an open order then stay in throttle
                        If COrderUtils.IsOrderLive(oOrder.OrderEvent) Then
                            bOpenOrder = True
                            Exit For
                        End If
                    Next
                End If

                ' With no position and no live order, the trade is removed; the check below then
                ' finds no key, so no choke test runs for it.
                If Not bOpenOrder Then
                    mcolThrottleTrades.Remove(sThrottleKey)
                    LogTradeThrottle(String.Format("{0}, {1}: Position removed either manually or via tradeplan; Broker: {2}, Account{3}, Last: {4}, Quantity: {5}.", _
                                                tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sExchange, sBroker, sAccount, tCurTrade.dLastPrice, tCurTrade.nQuantity), False, TRADE_THROTTLE_LOG)

                    'update the trade throttle UI
                    UpdateThrottleStatus()
                End If

            End If

            ' The trade is read again because the branches above may have removed it or stored a
            ' new stop and last price.
            If mcolThrottleTrades.ContainsKey(sThrottleKey) Then

                tCurTrade = mcolThrottleTrades.Item(sThrottleKey)
                nQuantity = tCurTrade.nQuantity
                ' Outside sim mode this stored last price is the value tested against the stop.
                dLast = tCurTrade.dLastPrice

                'check for choke stop violation on real or sim
                If moOTUtility.SimMode Then

                    ' Sim mode rereads the price from the bar data of the trade account's
                    ' position. Otherwise the last price stored on the trade is tested.
                    If moClient.OpenPositionCollection.ContainsPosition(tCurTrade.sAccount, tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType) Then
                        oPositionMgr = moClient.OpenPositionCollection.Position(tCurTrade.sAccount, tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType)
                        If Not IsNothing(oPositionMgr) Then
                            oPosition = oPositionMgr.Position(sSymbol, nSymbolType)
                            If Not IsNothing(oPosition) Then

                                oDP = moDataManager.GetDP(tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType, oPosition.Periodicity, oPosition.Compression)

                                If Not IsNothing(oDP) Then
                                    If oDP.NumRec > 0 Then
                                        moDataManager.GetLastBarInfo(oDP, True, nLastRec, dtLast, dLast)
                                        ' For sim tick chokes the last bar's worst price for the
                                        ' trade is tested: the low for a long and the high for a
                                        ' short. Otherwise the last value from GetLastBarInfo is
                                        ' used.
                                        If moTradeThrottle.mbTickChoke Then
                                            dLast = IIf(tCurTrade.bLong, oDP.Low(nLastRec), oDP.High(nLastRec))
                                        Else
                                            dLast = dLast
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                'end choke take place regardless of real or sim
                If tCurTrade.dChokeStop <> 0 AndAlso IIf(tCurTrade.bLong, dLast <= tCurTrade.dChokeStop, dLast >= tCurTrade.dChokeStop) Then
                    ' A stop of zero never triggers. A long trade is closed when price is at or
                    ' below the stop, and a short when it is at or above it. For example, a long
                    ' with a stop of 95 and a price of 94.5 is closed.
                    moClient.CloseEntirePosition(tCurTrade.sAccount, tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sCountry, tCurTrade.oSymbol.sExchange, tCurTrade.oSymbol.nSymbolType, False, sOrderKey)
                    ' The trade leaves the throttle as soon as the close is requested. The log
                    ' line that follows shows the stored last price, not the sim price that was
                    ' tested.
                    mcolThrottleTrades.Remove(sThrottleKey)
                    LogTradeThrottle(String.Format("{0}, {1}: Position closed by choke violation; Broker: {2}, Account{3}, Choke Stop: {4}; Last: {5}, Quantity: {6}.", _
                                                tCurTrade.oSymbol.sSymbol, tCurTrade.oSymbol.sExchange, moClient.Broker, tCurTrade.sAccount, tCurTrade.dChokeStop, tCurTrade.dLastPrice, tCurTrade.nQuantity), False, TRADE_THROTTLE_LOG)

                    'update the trade throttle UI
                    UpdateThrottleStatus()
                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' From the trade throttle exit button.
    ''' </summary>
    Private Sub moTradeThrottle_OnCloseThrottle() Handles moTradeThrottle.OnCloseThrottle

        ' Receives the native stack text from the exception filter for the log.
        Dim sStack As String = String.Empty

        Try

            ' The header names the default account whose trades are collected below.
            LogTradeThrottle(String.Format("--- Exit Trades: {0}.", goBrokerManager.DefaultBroker.DefaultAccount.AccountName), True, TRADE_THROTTLE_LOG)

            Dim sapotTrades As SortedList(Of String, TypeThrottleTrade)
            Dim oOTRData As IOTRTData
            Dim oPosition As IPosition
            Dim sKey As String

            ' Only trades whose account matches the default account, ignoring case, are copied.
            ' They are re-keyed with the default broker, and SortedList.Add throws if two trades
            ' produce the same key.
            If Not IsNothing(mcolThrottleTrades) Then
                Dim tTrade As TypeThrottleTrade
                sapotTrades = New SortedList(Of String, TypeThrottleTrade)
                For Each tTrade In mcolThrottleTrades.Values
                    If String.Compare(tTrade.sAccount, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, True) = 0 Then
                        sKey = CTradePlanUtils.CreateKey(goBrokerManager.DefaultBroker.Broker, tTrade.sAccount, tTrade.oSymbol.sSymbol, tTrade.oSymbol.sCountry, tTrade.oSymbol.sExchange, tTrade.oSymbol.nSymbolType)
                        sapotTrades.Add(sKey, tTrade)
                    End If
                Next
            Else
                ' An empty list is still passed to the form, so its display is refreshed even
                ' without throttle trades.
                sapotTrades = New SortedList(Of String, TypeThrottleTrade)
            End If

            ' With Exit All checked, every open sub-position of the default account that is not
            ' already listed is added as a new potential trade.
            If moTradeThrottle.chkExitAll.Checked Then
                If goBrokerManager.DefaultBroker.OpenPositionCollection.NumPositions > 0 Then

                    For Each oPosition In goBrokerManager.DefaultBroker.OpenPositionCollection.SubPositions
                        If String.Compare(oPosition.AccountName, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, True) = 0 Then
                            sKey = CTradePlanUtils.CreateKey(goBrokerManager.DefaultBroker.Broker, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType)
                            If Not sapotTrades.ContainsKey(sKey) Then
                                ' The new trade starts from default values; only the fields set
                                ' below are filled.
                                Dim tTrade As TypeThrottleTrade = Nothing
                                tTrade.bTrade = True
                                ' The sign of the closeable quantity gives the direction. For
                                ' example, -200 becomes a short trade of 200, and 0 becomes a
                                ' short of 0.
                                tTrade.bLong = oPosition.CloseableQuantity > 0
                                tTrade.nQuantity = Math.Abs(oPosition.CloseableQuantity)
                                tTrade.oSymbol.sSymbol = oPosition.Symbol
                                tTrade.oSymbol.sCountry = oPosition.Country
                                tTrade.oSymbol.sExchange = oPosition.Exchange
                                tTrade.oSymbol.nSymbolType = oPosition.SymbolType
                                ' Group, name and last price are filled only when a real-time data
                                ' object exists; otherwise the last price stays zero.
                                oOTRData = moDataManager.GetDataObject(tTrade.oSymbol.sSymbol, tTrade.oSymbol.sCountry, tTrade.oSymbol.sExchange, tTrade.oSymbol.nSymbolType)
                                If Not IsNothing(oOTRData) Then
                                    tTrade.oSymbol.sGroup = oOTRData.Group
                                    tTrade.oSymbol.sName = oOTRData.Name
                                    tTrade.dLastPrice = oOTRData.GetRTFieldDouble(enuField.PRICE_LAST)
                                End If
                                tTrade.dMargin = oPosition.Margin

                                ' Funds needed are quantity times last price for stocks (100
                                ' shares at 25 gives 2500), quantity times margin for FutureCFD
                                ' when margin is positive, and zero for other types.
                                If oPosition.SymbolType = enuSymbolType.Stock Then
                                    tTrade.dFundsNeeded = Math.Abs(tTrade.nQuantity * tTrade.dLastPrice)
                                ElseIf oPosition.SymbolType = enuSymbolType.FutureCFD Then
                                    If tTrade.dMargin > 0 Then tTrade.dFundsNeeded = Math.Abs(tTrade.nQuantity * tTrade.dMargin)
                                End If

                                ' The key was checked just above, so this Add cannot hit a
                                ' duplicate key.
                                sapotTrades.Add(sKey, tTrade)
                            End If
                        End If
                    Next

                End If
            End If

            'new Thorttle can have trades different from ThrottleForm trades but it gets only filled by Exit Throttle
            moTradeThrottle.DisplayPotentialTrades(sapotTrades)

            'To display existing Throttle trades in Actual Positions
            Call RefreshTradeThrottle()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' User clicked on the throttle exit button
    ''' </summary>
    ''' <param name="bCancel">True if user wants to cancel instead of exit</param>
    Private Sub moTradeThrottle_OnExitThrottle(ByRef bCancel As Boolean) Handles moTradeThrottle.OnExitThrottle

        ' Receives the native stack text from the exception filter for the log.
        Dim sStack As String = String.Empty

        Try

            ' While the application is exiting, the handler returns without prompting and leaves
            ' bCancel unchanged.
            If goGlobals.gbExit Then Exit Sub

            'check to see if trades are still running in throttle
            If Not mcolThrottleTrades Is Nothing AndAlso _
               mcolThrottleTrades.Count > 0 AndAlso _
               MsgBox(TL("The current Choke levels will continue to manage all existing Trade Throttle positions.\nAre you sure you want to exit?", New Object() {}), MsgBoxStyle.OkCancel, TL("Exit Trade Throttle", New Object() {})) = MsgBoxResult.Cancel Then
                ' The prompt is shown only when throttle trades remain, because AndAlso stops at
                ' an empty collection. Choosing Cancel sets the ByRef flag so the caller keeps the
                ' form open.
                bCancel = True
                Exit Sub
            End If

            ' The form is hidden, not disposed, so it can be shown again with its state intact.
            If Not moTradeThrottle Is Nothing Then
                LogTradeThrottle("--- Trade throttle is closed" & vbNewLine, True, TRADE_THROTTLE_LOG)
                ' The choke levels stay active after hiding, so open throttle trades are still
                ' managed.
                moTradeThrottle.Hide()
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the chosen throttle symbol in the chart at the main periodicity and compression, not
    ''' at the trade's own settings, and does nothing when moOTUtility is missing.
    ''' </summary>
    Private Sub moTradeThrottle_OnChartSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType) Handles moTradeThrottle.OnChartSymbol

        Dim sStack As String = String.Empty

        Try

            If IsNothing(moOTUtility) Then Exit Sub

            moOTUtility.ReplaceChart(sSymbol, sCountry, sExchange, nSymbolType, goGlobals.MainPeriodicity, goGlobals.MainCompression)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, True)
        End Try

    End Sub

    '==========================================================
    Private Sub TradeBasket_OnChartSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType)

        ' Same chart replacement as the throttle handler, but without the exception filter, so
        ' exceptions reach whatever raised the basket event.
        If IsNothing(moOTUtility) Then Exit Sub

        moOTUtility.ReplaceChart(sSymbol, sCountry, sExchange, nSymbolType, goGlobals.MainPeriodicity, goGlobals.MainCompression)

    End Sub

    '==========================================================
    Private Sub TradeBasket_OnTradeBasketFormClosing(ByVal oFrm As frmTradeBasket)
        ' Keeps mcolFrmTradeBasket in step with DisplayBasketUI, which adds each form it shows.
        mcolFrmTradeBasket.Remove(oFrm)
    End Sub


    Public Sub DisplayBasketUI(ByVal sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef asName() As String) Implements ITradePlanManager.DisplayBasketUI

        Dim sStack As String = String.Empty

        Try

            ' A new basket form is created on every call, so several baskets can be open at once.
            Dim frmBasket As New frmTradeBasket

            ' When Init fails, the form is never shown. It is closed and disposed at once, and the
            ' user is told that every symbol in the basket is already in a trade.
            If frmBasket.Init(True, moDataManager, sGroup, asSymbol, asCountry, asExchange, anSymbolType, asName,
                              False, moOTUtility) Then
                ' The handlers and the list entry are set up before Show, so the form's events are
                ' handled from its first display.
                AddHandler frmBasket.OnChartSymbol, AddressOf TradeBasket_OnChartSymbol
                AddHandler frmBasket.OnSubmitOrders, AddressOf TradeBasket_OnSubmitOrders
                AddHandler frmBasket.OnTradeBasketFormClosing, AddressOf TradeBasket_OnTradeBasketFormClosing
                mcolFrmTradeBasket.Add(frmBasket)
                frmBasket.Show()
            Else
                frmBasket.Close()
                frmBasket.Dispose()
                MsgBox(TL("All symbols in the selected basket are already in trade."), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, TL("Trade Basket Failure"))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
            ' Errors are logged with False as the final argument, where the throttle handlers pass
            ' True.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack, False)
        End Try

    End Sub

#End Region 'Trade Throttle Key Event

#End Region  'Key Events

End Class
