' Drives the trade throttle form's display. It counts how many stock and future symbols in each
' signal category pass the form's filter check boxes, and writes passed/total counts into the
' labels. It also moves the allocation and choke track bars to match their text values, and hands
' potential trades to the orders control. Both track bar setters first run ValidateUI, which stops
' at the first invalid setting with a message box, leaving the bar unchanged. The delegate types
' fix the signatures of the form's events, and the ByRef ones let a handler pass a value back to
' the code that raised the event.
Option Strict Off
Option Explicit On

Imports DravoNo.modLocalize
Imports DravoNo

Partial Friend Class frmTradeThrottle
    Inherits DravoNo.frmBase

    Friend Delegate Sub OnChartSymbolEventHandler(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType)
    Friend Delegate Sub OnUpdateThrottleStatusEventHandler()
    Friend Delegate Sub OnUpdateTradeThrottlePotentialEventHandler(ByVal bUseAllBP As Boolean)
    Friend Delegate Sub OnSubmitOrdersEventHandler(ByVal colTrades As SortedList(Of String, TypeThrottleTrade), ByVal bCloseTrades As Boolean)
    Friend Delegate Sub OnChokeThrottleEventHandler()
    ''' <summary>
    ''' A handler sets bCancel to True to tell the raiser to stop the exit.
    ''' </summary>
    Friend Delegate Sub OnExitThrottleEventHandler(ByRef bCancel As Boolean)
    Friend Delegate Sub OnCloseThrottleEventHandler()
    ''' <summary>
    ''' The handler answers through the ByRef bOption argument rather than a return value.
    ''' </summary>
    Friend Delegate Sub IsOptionTradePlanEventHandler(ByRef bOption As Boolean)
    Friend Delegate Sub OnTradeThrottleEventHandler()

    Friend ReadOnly Property Priority() As String
        Get
            Return msPriority
        End Get
    End Property

    ''' <summary>
    ''' The trades are passed to the orders control as built by the caller, keyed by string.
    ''' </summary>
    Friend Sub DisplayPotentialTrades(ByVal colTrades As SortedList(Of String, TypeThrottleTrade))

        ctlThrottleOrders.AddOrders(colTrades)

    End Sub

    ''' <summary>
    ''' anSignals, anPatterns, abGroupConfirm and abEquityFilter are read at the same index as
    ''' atSymbols, so each must be at least as long. The counters are locals that start at zero, so
    ''' every call recounts from scratch. When atSymbols is Nothing or empty, every label shows 0/0.
    ''' </summary>
    Friend Sub DisplayFLValues( _
        ByVal atSymbols() As tSymbol, _
        ByVal anSignals() As enuSignals, _
        ByVal anPatterns() As enuPatternDirection, _
        ByVal abGroupConfirm() As Boolean, _
        ByVal abEquityFilter() As Boolean, _
        ByVal sAccountName As String, _
        ByVal colPositions As DravoNo.IPositionCollection, _
        ByVal colOrders As DravoNo.IOrderCollection, _
        ByVal colLongTrades As SortedList(Of Integer, tSymbol), _
        ByVal colShortTrades As SortedList(Of Integer, tSymbol), _
        ByVal bUpdateTradeList As Boolean)

        Dim bRet As Boolean
        Dim nPosRow As Integer
        Dim nPosFL As Integer
        Dim nPosFT As Integer
        Dim nRows As Integer
        Dim nNewFL As Integer
        Dim nNewFT As Integer
        Dim nChokeFL As Integer
        Dim nChokeFT As Integer
        Dim nContractFL As Integer
        Dim nContractFT As Integer
        Dim nChartFL As Integer
        Dim nChartFT As Integer
        Dim bGotPosition As Boolean

        If atSymbols IsNot Nothing AndAlso atSymbols.Length > 0 Then

            For nRows = 0 To atSymbols.Length - 1

                ' Only stocks and futures are counted
                If atSymbols(nRows).nSymbolType = enuSymbolType.CommonStock _
                  Or atSymbols(nRows).nSymbolType = enuSymbolType.Future Then
                    ' A symbol passes only if the account holds no position and no order on it.
                    ' After that, each checked filter can only turn bRet from True to False, and
                    ' once it is False the later filters are skipped.
                    bRet = Not colPositions.ContainsPosition(sAccountName, _
                                                             atSymbols(nRows).sSymbol, _
                                                             atSymbols(nRows).sCountry, _
                                                             atSymbols(nRows).sExchange, _
                                                             atSymbols(nRows).nSymbolType)
                    If bRet Then
                        bRet = Not colOrders.ContainsOrdersByUnderlyer(sAccountName, _
                                                                       atSymbols(nRows).sSymbol, _
                                                                       atSymbols(nRows).sCountry, _
                                                                       atSymbols(nRows).sExchange, _
                                                                       atSymbols(nRows).nSymbolType)
                    End If

                    ' Do not include signal filters if there was an outstanding order (as above)
                    If bRet AndAlso chkRequireSignal.Checked Then

                        bGotPosition = False
                        ' The long list is checked first and the short list second, so a symbol
                        ' found in both takes the short-side result. A symbol in neither list
                        ' fails this filter.
                        For Each tSymbol As tSymbol In colLongTrades.Values
                            If Object.Equals(tSymbol, atSymbols(nRows)) Then
                                bGotPosition = (anSignals(nRows) = enuSignals.BuyEntry _
                                            OrElse anSignals(nRows) = enuSignals.BuyEntrySoft _
                                            OrElse anSignals(nRows) = enuSignals.BuyReinforce1 _
                                            OrElse anSignals(nRows) = enuSignals.BuyReinforce1Soft)
                                Exit For
                            End If
                        Next

                        For Each tSymbol As tSymbol In colShortTrades.Values
                            If Object.Equals(tSymbol, atSymbols(nRows)) Then
                                bGotPosition = (anSignals(nRows) = enuSignals.SellEntry _
                                            OrElse anSignals(nRows) = enuSignals.SellEntrySoft _
                                            OrElse anSignals(nRows) = enuSignals.SellReinforce1 _
                                            OrElse anSignals(nRows) = enuSignals.SellReinforce1Soft)
                                Exit For
                            End If
                        Next

                        bRet = bGotPosition

                    End If

                    ' Do not include pattern filters if there was an outstanding order (as above)
                    If bRet AndAlso chkRequirePattern.Checked Then

                        bGotPosition = False
                        ' This uses the same long-then-short order as the signal filter. A
                        ' long-list symbol needs a Bullish pattern and a short-list symbol needs a
                        ' Bearish one.
                        For Each tSymbol As tSymbol In colLongTrades.Values
                            If Object.Equals(tSymbol, atSymbols(nRows)) Then
                                bGotPosition = (anPatterns(nRows) = enuPatternDirection.Bullish)
                                Exit For
                            End If
                        Next

                        For Each tSymbol As tSymbol In colShortTrades.Values
                            If Object.Equals(tSymbol, atSymbols(nRows)) Then
                                bGotPosition = (anPatterns(nRows) = enuPatternDirection.Bearish)
                                Exit For
                            End If
                        Next

                        bRet = bGotPosition

                    End If

                    ' Do not include group confirm filters if there was an outstanding order (as above)
                    If bRet AndAlso chkGroupConf.Checked Then
                        bRet = abGroupConfirm(nRows)
                    End If

                    ' Apply equity filters only if the pattern and group confirm filters will succeed
                    If bRet Then
                        ' A True equity filter flag excludes the symbol.
                        bRet = Not abEquityFilter(nRows)
                    End If

                    ' Each case adds to its total whatever bRet is, and to its passed count only
                    ' when bRet is True. For example, three entry-signal symbols with one passing
                    ' give "New (1/3)". Signals outside the eight listed add to no category.
                    Select Case anSignals(nRows)
                        Case enuSignals.BuyEntry, enuSignals.SellEntry
                            nChokeFL = nChokeFL + 1
                            If bRet Then
                                nContractFL = nContractFL + 1
                            End If

                        Case enuSignals.BuyEntrySoft, enuSignals.SellEntrySoft
                            nChokeFT = nChokeFT + 1
                            If bRet Then
                                nContractFT = nContractFT + 1
                            End If

                        Case enuSignals.BuyReinforce1, enuSignals.SellReinforce1
                            nNewFL = nNewFL + 1
                            If bRet Then
                                nPosFL = nPosFL + 1
                            End If

                        Case enuSignals.BuyReinforce1Soft, enuSignals.SellReinforce1Soft
                            nNewFT = nNewFT + 1
                            If bRet Then
                                nPosFT = nPosFT + 1
                            End If
                    End Select

                    ' Count the pattern indicator
                    If anPatterns(nRows) <> enuPatternDirection.Neutral _
                      AndAlso anPatterns(nRows) <> enuPatternDirection.None Then
                        nChartFL = nChartFL + 1
                        If bRet Then
                            nChartFT = nChartFT + 1
                        End If
                    End If

                End If

            Next

        End If

        ' Each label shows passed/total. Label names do not follow counter names: entry counts go
        ' to New, soft entry to Forming, Reinforce1 to Reinforcing, and soft reinforce to bars. TL
        ' receives the whole text with the numbers already in it.
        lblNew.Text = TL("New (" & CStr(nContractFL) & "/" & CStr(nChokeFL) & ")")
        lblForming.Text = TL("Forming (" & CStr(nContractFT) & "/" & CStr(nChokeFT) & ")")
        lblReinforcing.Text = TL("Reinforcing (" & CStr(nPosFL) & "/" & CStr(nNewFL) & ")")
        lblBars.Text = TL("bars (" & CStr(nPosFT) & "/" & CStr(nNewFT) & ")")
        lblPatterns.Text = TL("Chart Pattern (" & CStr(nChartFT) & "/" & CStr(nChartFL) & ")")

    End Sub

    Friend Sub SetTotalAllocation()

        ' Set the allocation trackbar from the total allocation text
        Dim vMax As Single

        If Not ValidateUI() Then
            Return
        End If

        ' With Option Strict Off, the label text converts implicitly to Single, and text that is
        ' not numeric throws at this line.
        vMax = lblMaxMargin.Text

        ' The allocation is mapped as a fraction of the maximum margin onto the bar range, then
        ' clamped to Minimum..Maximum. For example, with a range of 0..100, a max margin of 50000
        ' and text 25000, the fraction is 0.5, giving Value 50. Text above the max margin pins the
        ' bar at Maximum.
        trkTotalAllocation.Value = _
          Math.Max( _
            Math.Min( _
              trkTotalAllocation.Minimum _
                + CSng(txtTotalAllocation.Text) / vMax _
                  * (trkTotalAllocation.Maximum - trkTotalAllocation.Minimum), _
              trkTotalAllocation.Maximum), _
            trkTotalAllocation.Minimum)

    End Sub

    Friend Sub SetChoke()

        ' Set the choke trackbar from the choke level text
        Dim vMin As Single
        Dim vMax As Single

        If Not ValidateUI() Then
            Return
        End If

        ' Both bounds come from label text, so the labels must be filled before this runs.
        vMin = lblMinChoke.Text
        vMax = lblMaxChoke.Text

        ' The choke text is mapped linearly from vMin..vMax onto the bar range, then clamped. For
        ' example, with vMin 1, vMax 5, text 3 and a range of 0..10, the result is 0 +
        ' (3-1)/(5-1)*10 = 5.
        trkChoke.Value = _
          Math.Max( _
            Math.Min( _
              trkChoke.Minimum _
                + (CSng(cmdChoke.Text) - vMin) / (vMax - vMin) _
                  * (trkChoke.Maximum - trkChoke.Minimum), _
              trkChoke.Maximum), _
            trkChoke.Minimum)

    End Sub

    ''' <summary>
    ''' Checks run in order and the first failure shows one message and returns False. Later fields
    ''' are then not checked.
    ''' </summary>
    Private Function ValidateUI() As Boolean

        ' Validate the input data from the throttle screen
        If cmbTradeplan.SelectedIndex < 0 Then
            MsgBox(TL("Select a trade plan."), MsgBoxStyle.OkOnly, TL("Invalid settings"))
            Return False
        End If

        ' IsNumeric is tested first so that CInt never sees non-numeric text. CInt rounds a
        ' fractional entry before the 0..100 range check.
        If Not IsNumeric(nudBPperTrade.Text) OrElse CInt(nudBPperTrade.Text) < 0 OrElse CInt(nudBPperTrade.Text) > 100 Then
            MsgBox(TL("Allocation per trade must be a number between 0 and 100."), MsgBoxStyle.OkOnly, TL("Invalid settings"))
            Return False
        End If

        ' The bars-in-trade count is only checked when chkInSignal is ticked, so a bad value is
        ' accepted while the box is clear.
        If chkInSignal.Checked Then
            If Not IsNumeric(txtInBars.Text) OrElse CInt(txtInBars.Text) < 0 Then
                MsgBox(TL("Number of bars in trade must be a non-negative."), MsgBoxStyle.OkOnly, TL("Invalid settings"))
                Return False
            End If
        End If

        ' Likewise, the group signal count is only checked when group confirmation is ticked.
        If chkGroupConf.Checked Then
            If Not IsNumeric(txtGroupSignals.Text) OrElse CInt(txtGroupSignals.Text) < 0 Then
                MsgBox(TL("Group signal confimation signals must be a non-negative."), MsgBoxStyle.OkOnly, TL("Invalid settings"))
                Return False
            End If
        End If

        Return True

    End Function

End Class
