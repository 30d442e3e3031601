' Fills a prices grid with one row per position and a closing "Net Position" row, and drives a
' volatility viewer for the same data series. DisplayPrices picks either historical or live option
' chains, matches each option position to a chain contract or prices it from a model, and adds
' quantity-weighted totals; it also stores the count of new positions that tdbPrices_FetchRowStyle
' later shades. The grid handlers format cells, filter keys and jump from a clicked option row to
' the option chain. The column menus save visibility to the profile INI. The volatility scrollbar
' and date picker each set mnVolatilityBar and mdVolatilityDate, then call UpdateFormFields, which
' rebuilds the dataset; both skip work while mbInit is set.
Imports DravoNo
Imports VTUtility100
Imports VTProcess100
Imports VTUtility100.modUtility
Imports DravoNo.modOTLibrary
Imports DravoNo.modOTConstants
Imports DravoNo.modOptionables
Imports DravoNo.modPriceDataConstantsAndUDTs
Imports VTUtility100.modOptionsUtils
Imports VTUtility100.CNaNLib

Imports EvveRen.CDBUtils

Imports VTBrokerageUI100.frmScenario
Imports VTUtility100.frmConfigureGrid
Imports EvveRen
Imports C1.Win.C1Chart3D
Imports C1.Win.C1TrueDBGrid
Imports VTProcess100.modMain

Imports VTProcess100.CRTData

Partial Public Class ctlOptionFinder
    Inherits DravoNo.ctlBase

#Region "Tradeplan Options module 3 - Real Time Development"


    '   count of the # of the "pending new" positions in the current grid view (same line)

#Region "Volatility Viewer Declarations"

#End Region

#Region "Display Prices"

    ''' <summary>
    ''' Each position becomes a row whose price and greek columns come from one of three sources: a
    ''' historical chain contract, a live chain contract, or a model when no contract matches.
    ''' Quantity-weighted sums collected along the way go into the final "Net Position" row. All
    ''' sums start at zero as VB locals.
    ''' </summary>
    Private Sub DisplayPrices(ByVal oDP As CNSDPBase, ByVal nNewPositions As Integer)
        Dim dDelta As Single, dClose As Single, dTheta As Single, nQuantity As Integer, nActQuantity As Integer, nMultiplier As Integer
        Dim dLast As Single, dBid As Single, dAsk As Single, dGamma As Single, dNet As Single, dBidExtended As Single, dAskExtended As Single, dNetDelta As Single, dGammaValue As Single, dGammaExtended As Single, dGammaNet As Single, dTotClosingValue As Single, dVega As Single, dVegaNet As Single
        Dim oOption As IOptionContract()
        'NOTE: oOption only contains values at this point if we are a indeed plot option contracts, and if we for indeed there!
        Dim nHistDPPos As Integer
        Dim nHistOppDPPos As Integer
        Dim oOnDay As CPositionInfo
        Dim oFoundContract As IOptionContract


        ' This is a second series, daily and confirmed, used for closes and position value. Its
        ' record index, nHistOppDPPos, is found separately from oDP's nHistDPPos because the two
        ' series need not line up.
        Dim dpClosePrices As CNSDPBase = oDP.GetDP(enuDPConfirmation.UCNF, enuPeriodicity.Daily, 1)

        Dim bCanViewHistPrices As Boolean

        ' Rows are cleared first, so repeated calls rebuild the grid rather than append to it.
        mdtPrices.Rows.Clear()

        'reset the data binding in case we have more columns or less than the last time we set the data binding
        tdbPrices.SetDataBinding(mdtPrices, "", True)

        ' Only data and tradeplan modes show prices as of goGlobals.OT_Now. Every other mode uses
        ' the newest record and live quotes.
        bCanViewHistPrices = (goGlobals.Mode = enuMode.tMPdata) Or (goGlobals.Mode = enuMode.tMPtradeplan)

        Dim dicCalls As SortedList(Of Date, IOptionContract())
        Dim dicPuts As SortedList(Of Date, IOptionContract())
        ' In historical mode both index lookups use goGlobals.OT_Now. In live mode the chains are
        ' taken up to Date.MaxValue and both indices point at the last record, so the greeks and
        ' closes below read the latest bar.
        If bCanViewHistPrices Then
            dicCalls = oDP.OptionData.GetSortedHistChainGroupedByDate(True)
            dicPuts = oDP.OptionData.GetSortedHistChainGroupedByDate(False)
            nHistDPPos = oDP.FindRecordByDate(goGlobals.OT_Now)
            nHistOppDPPos = dpClosePrices.FindRecordByDate(goGlobals.OT_Now)
        Else
            dicCalls = oDP.OptionData.GetSortedChainGroupedByDate(True, Date.MaxValue)
            dicPuts = oDP.OptionData.GetSortedChainGroupedByDate(False, Date.MaxValue)
            nHistDPPos = oDP.NumRec - 1
            nHistOppDPPos = dpClosePrices.NumRec - 1
        End If

        ' The count is kept for tdbPrices_FetchRowStyle, which runs later while the grid paints.
        mnNewPositions = nNewPositions

        If Not mcolAllPositions Is Nothing Then

            If mcolAllPositions.Count > 0 Then

                For lPos As Integer = 0 To mcolAllPositions.Count - 1

                    Dim sPosString As String = BuildPositionString(mcolAllPositions(lPos))

                    Dim oorder As CPositionInfo = mcolAllPositions(lPos)

                    If oorder.SymbolType = enuSymbolType.Option Then

                        oOption = Nothing
                        oFoundContract = Nothing

                        ' The chain is looked up by expiration date first; a missing date leaves
                        ' oOption as Nothing and sends the position to the model branch.
                        If oorder.Contract.Call Then
                            If dicCalls.ContainsKey(oorder.Contract.ExpirationDate) Then oOption = dicCalls(oorder.Contract.ExpirationDate)
                        Else
                            If dicPuts.ContainsKey(oorder.Contract.ExpirationDate) Then oOption = dicPuts(oorder.Contract.ExpirationDate)
                        End If

                        If Not oOption Is Nothing Then

                            ' The scan does not stop at the first hit, so if several contracts
                            ' share the strike, the last one is used.
                            For i As Integer = 0 To oOption.Length - 1
                                If oOption(i).Contract.StrikePrice = oorder.Contract.StrikePrice Then
                                    oFoundContract = oOption(i)
                                End If
                            Next
                        End If

                        If Not oFoundContract Is Nothing Then

                            ' Short positions flip the sign of each greek shown in their row. The
                            ' dDelta, dTheta and dGamma values kept for the totals stay unsigned,
                            ' because the totals already multiply by the signed quantity.
                            nMultiplier = TIIf(oorder.Quantity < 0, -1, 1)
                            'we want to display two different quantities in the grid, one actual because collatus is a bit strange, and one normalized for the openposition display
                            If oorder.Open Then
                                nQuantity = oorder.Quantity / oFoundContract.Contract.Unit
                                If nQuantity = 0 AndAlso Not mcolGridPositions Is Nothing AndAlso mcolGridPositions.ContainsKey(BuildOptionName(oorder.OrderClass = IOrder.enuOrderClass.Call, oorder.Contract.UnderlyingSymbol, oorder.Contract.ExpirationDate, oorder.Contract.StrikePrice)) Then
                                    nActQuantity = oorder.Quantity / oFoundContract.Contract.Unit
                                Else
                                    nActQuantity = 0
                                End If
                            Else
                                nQuantity = 0
                                nActQuantity = oorder.Quantity / oFoundContract.Contract.Unit

                            End If

                            ' The historical row leaves bid, ask, volume, previous volume and open
                            ' interest empty and sets vega to 0. Its greeks and IV are read at
                            ' nHistDPPos and its close at nHistOppDPPos.
                            If bCanViewHistPrices Then

                                mdtPrices.Rows.Add(sPosString, _
                                    nQuantity, _
                                    nActQuantity, _
                                    oFoundContract.Last, _
                                    Nothing, _
                                    Nothing, _
                                    oFoundContract.HistClose(dpClosePrices, nHistOppDPPos), _
                                    Nothing, _
                                    Nothing, _
                                    Nothing, _
                                    oFoundContract.HistDelta(oDP, nHistDPPos) * nMultiplier, _
                                    oFoundContract.HistTheta(oDP, nHistDPPos) * nMultiplier, _
                                    oFoundContract.HistGamma(oDP, nHistDPPos) * nMultiplier, _
                                    0, _
                                    oFoundContract.HistIV(oDP, nHistDPPos),
                                    oorder.Contract.ExpirationDate,
                                    oorder.Contract.StrikePrice,
                                    oorder.Contract.Call)

                                dLast = oFoundContract.Last
                                dBid = oFoundContract.Bid
                                dAsk = oFoundContract.Ask
                                dDelta = oFoundContract.HistDelta(oDP, nHistDPPos)
                                dTheta = oFoundContract.HistTheta(oDP, nHistDPPos)
                                dGamma = oFoundContract.HistGamma(oDP, nHistDPPos)
                                dVega = 0
                            Else

                                ' The live row takes quotes, volume, open interest and greeks
                                ' straight from the contract, with the same sign flip for short
                                ' positions.
                                mdtPrices.Rows.Add(sPosString, _
                                    nQuantity, _
                                    nActQuantity, _
                                    oFoundContract.Last, _
                                    oFoundContract.Bid, _
                                    oFoundContract.Ask, _
                                    oFoundContract.HistClose(dpClosePrices, nHistOppDPPos), _
                                    oFoundContract.Volume, _
                                    oFoundContract.PrevVolume, _
                                    oFoundContract.OpenInterest,
                                    oFoundContract.Delta * nMultiplier,
                                    oFoundContract.Theta * nMultiplier,
                                    oFoundContract.Gamma * nMultiplier,
                                    oFoundContract.Vega * nMultiplier,
                                    oFoundContract.IV,
                                    oorder.Contract.ExpirationDate,
                                    oorder.Contract.StrikePrice,
                                    oorder.Contract.Call)

                                dLast = oFoundContract.Last
                                dBid = oFoundContract.Bid
                                dAsk = oFoundContract.Ask
                                dDelta = oFoundContract.Delta
                                dTheta = oFoundContract.Theta
                                dGamma = oFoundContract.Gamma
                                dVega = oFoundContract.Vega
                            End If
                        Else
                            ' When no chain contract matches, the price and greeks are modelled
                            ' from the underlying close at nHistDPPos, plus the position's own
                            ' interest and IV at nHistOppDPPos. Results come back through the
                            ' ByRef arguments dLast, dDelta, dGamma, dTheta and dVega.
                            CalculateOptionValue(oorder.Contract.Call, oDP.Close(nHistDPPos), oorder.Contract.StrikePrice, oorder.Interest(nHistOppDPPos), oorder.IV(nHistOppDPPos), oDP.Date(nHistDPPos), oorder.Contract.ExpirationDate, dLast)
                            OptionCalculateDeltaGammaTheta(oorder.Contract.Call, oDP.Close(nHistDPPos), oorder.Contract.StrikePrice, oorder.Interest(nHistOppDPPos), oorder.IV(nHistOppDPPos), oDP.Date(nHistDPPos), oorder.Contract.ExpirationDate, dDelta, dGamma, dTheta)
                            OptionCalculateVega(oorder.Contract.Call, oDP.Close(nHistDPPos), oorder.Contract.StrikePrice, oorder.Interest(nHistOppDPPos), oorder.IV(nHistOppDPPos), oorder.Contract.ExpirationDate, oDP.Date(nHistDPPos), dVega)

                            mdtPrices.Rows.Add(sPosString, _
                                                                Nothing, _
                                                                Nothing, _
                                                                Math.Round(CDbl(dLast), 2), _
                                                                Nothing, _
                                                                Nothing, _
                                                                Nothing, _
                                                                Nothing, _
                                                                Nothing, _
                                                                Nothing, _
                                                                CSng(dDelta), _
                                                                CSng(dTheta), _
                                                                CSng(dGamma), _
                                                                CSng(dVega), _
                                                                CSng(oorder.IV(nHistOppDPPos)),
                                                                Nothing,
                                                                Nothing,
                                                                Nothing)
                            ' The modelled price has no market, so bid and ask are set to it; the
                            ' closing-value sums below then use that price.
                            dBid = dLast
                            dAsk = dLast
                        End If
                    Else
                        ' --- Equities
                        '11/28/08 add theoretical value for Equities
                        dLast = oDP.Close(nHistDPPos)

                        If oorder.Open Then
                            nQuantity = mcolAllPositions(lPos).Quantity
                            nActQuantity = 0
                        Else
                            nQuantity = 0
                            nActQuantity = oorder.Quantity
                        End If
                        dDelta = TIIf(oorder.Quantity > 0, 1, -1)
                        dTheta = 0
                        dGamma = 0
                        dVega = 0

                        ' Bid and ask equal the close in historical mode or when the data server
                        ' is end-of-day. Otherwise a real-time reference is taken for the quotes.
                        If bCanViewHistPrices OrElse goDataServer.EOD Then
                            dBid = dLast
                            dAsk = dLast

                            mdtPrices.Rows.Add(sPosString, _
                            nQuantity, _
                            nActQuantity, _
                            oDP.Close(nHistDPPos), _
                            dBid, _
                            dAsk, _
                            Nothing, _
                            Nothing, _
                            Nothing, _
                            Nothing, _
                            dDelta, _
                            dTheta, _
                            dGamma, _
                            dVega, _
                            Nothing,
                            Nothing)
                        Else

                            Dim oMKTRec As CRTData
                            ' The reference is released right after its bid and ask are read. Any
                            ' new exit placed before FreeReference would leave it held.
                            oMKTRec = goDataServer.GetReference(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, Nothing)
                            dBid = oMKTRec.GetRTFieldDouble(enuField.rtBid)
                            dAsk = oMKTRec.GetRTFieldDouble(enuField.rtAsk)
                            mdtPrices.Rows.Add(sPosString, _
                                                                nQuantity, _
                                                                nActQuantity, _
                                                                oDP.Close(nHistDPPos), _
                                                                dBid, _
                                                                dAsk, _
                                                                Nothing, _
                                                                Nothing, _
                                                                Nothing, _
                                                                Nothing, _
                                                                dDelta, _
                                                                dTheta, _
                                                                dGamma, _
                                                                dVega, _
                                                                Nothing, _
                                                                Nothing, _
                                                                Nothing)
                            goDataServer.FreeReference(oMKTRec, Nothing)
                        End If
                    End If

                    ' Every sum is quantity × value / 100. For example, a long 200 at last 50 adds
                    ' 200 × 50 / 100 = 100 to dNet. The closing value uses bid for longs and ask
                    ' for shorts, and dNetDelta uses the opposite sides. dBidExtended sums theta.
                    dNet = dNet + (oorder.Quantity * dLast) / 100
                    dTotClosingValue = dTotClosingValue + (oorder.Quantity * TIIf(oorder.Quantity > 0, dBid, dAsk)) / 100
                    dNetDelta = dNetDelta + (oorder.Quantity * TIIf(oorder.Quantity > 0, dAsk, dBid)) / 100
                    dBidExtended = dBidExtended + (oorder.Quantity * dTheta) / 100
                    ' dGammaExtended accumulates delta. Option legs keep the delta's own sign, so
                    ' quantity 100 with delta -0.40 adds -0.40. Stock legs count one delta per
                    ' share, signed by the quantity.
                    dGammaExtended = dGammaExtended + (oorder.Quantity * TIIf(oorder.SymbolType = enuSymbolType.Option, dDelta, 1)) / 100
                    dGammaNet = dGammaNet + (oorder.Quantity * dGamma) / 100
                    dVegaNet = dVegaNet + (oorder.Quantity * dVega) / 100
                    oorder = Nothing
                Next

                ' The net row puts dNet under Last, the two closing sums under Bid and Ask (0 in
                ' historical mode), and rounded position value divided by 100 under the close
                ' column. The delta, theta, gamma and vega sums go under their greek columns.
                mdtPrices.Rows.Add("Net Position", _
                                    Nothing, _
                                    Nothing, _
                                    Math.Round(dNet, 2), _
                                    TIIf(bCanViewHistPrices, 0, Math.Round(dTotClosingValue, 2)), _
                                    TIIf(bCanViewHistPrices, 0, Math.Round(dNetDelta, 2)), _
                                    Math.Round(CTradeStats.PositionValue(mcolAllPositions, dpClosePrices, nHistOppDPPos), 2) / 100, _
                                    Nothing, _
                                    Nothing, _
                                    Nothing, _
                                    dGammaExtended, _
                                    dBidExtended, _
                                    dGammaNet, _
                                    dVegaNet, _
                                    Nothing,
                                    Nothing,
                                    Nothing,
                                    Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The last row is always the net row, so the mnNewPositions rows just above it are shaded. For
    ''' example, with RowCount 6 and mnNewPositions 2, rows 3 and 4 turn yellow. Row 5 gets blank
    ''' Position and Trade cells.
    ''' </summary>
    Private Sub tdbPrices_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles tdbPrices.FetchRowStyle

        Dim TextDescription As String = String.Empty

        With tdbPrices
            Try

                If e.Row >= .RowCount - 1 - mnNewPositions AndAlso e.Row < .RowCount - 1 Then
                    e.CellStyle.BackColor = Color.LightYellow
                ElseIf e.Row = .RowCount - 1 Then
                    .Item(e.Row, "Position") = ""
                    .Item(e.Row, "Trade") = ""
                End If

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), TextDescription)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & TextDescription, True)
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Only a selected option row with an expiration acts; the net row and equity or modelled rows
    ''' with no expiration are ignored. The tab index depends on the module 3 authorisation:
    ''' second-to-last if authorised, otherwise last. The option chain then selects the matching
    ''' expiration and strike.
    ''' </summary>
    Private Sub tdbPrices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbPrices.Click
        Dim TextDescription As String = String.Empty

        Dim dStrike As Single, dExpiration As Date, sUnderlying As String

        Try
            With tdbPrices

                If .SelectedRows.Count = 0 Then Exit Sub
                If .SelectedRows.Item(0) = .RowCount - 1 Then Exit Sub
                If IsDBNull(.Item(.SelectedRows.Item(0), "Expiration")) Then Exit Sub

                sUnderlying = moDP.Symbol

                dExpiration = CDate(.Item(.SelectedRows.Item(0), "Expiration"))
                dStrike = CSng(.Item(.SelectedRows.Item(0), "Strike"))

                If goSecurity.AuthorizedOptionsModule3() Then
                    Me.tabOptionAreas.SelectedIndex = Me.tabOptionAreas.TabPages.Count - 2
                Else
                    Me.tabOptionAreas.SelectedIndex = Me.tabOptionAreas.TabPages.Count - 1
                End If

                Me.ctlOptionChain.SelectOption(dExpiration, dStrike)

            End With
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), TextDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & TextDescription, True)
        End Try
    End Sub
    ''' <summary>
    ''' Digits 0 to 9 (codes 48 to 57), the minus sign (45) and backspace (8) pass through. Every
    ''' other key is marked handled, which keeps it out of the cell.
    ''' </summary>
    Private Sub tdbPrices_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tdbPrices.KeyPress
        Dim TextDescription As String = String.Empty
        Try
            'only want positive integers greater than zero here
            If (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) AndAlso Asc(e.KeyChar) <> 45 AndAlso Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), TextDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & TextDescription, True)
        End Try
    End Sub

    ''' <summary>
    ''' Price columns show zero or non-numeric values as blank, and other values as the current
    ''' culture's currency symbol with two decimals; in a US culture 2.5 shows as $2.50. Greek and
    ''' IV columns get three decimals. Empty values return early so no currency symbol is added.
    ''' </summary>
    Private Sub tdbPrices_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbPrices.FormatText
        Dim TextDescription As String = String.Empty

        Try
            If e.Value = "" Or e.Value Is Nothing Then Exit Sub 'this prevents format from giving curr symbol for nulls
            If True = (StrComp(e.Column.DataField, "Bid", CompareMethod.Text) = 0 Or StrComp(e.Column.DataField, "Ask", CompareMethod.Text) = 0 Or StrComp(e.Column.DataField, "Last", CompareMethod.Text) = 0 Or StrComp(e.Column.DataField, "Theo Last", CompareMethod.Text) = 0) Then
                If IsNumeric(e.Value) Then
                    If CSng(e.Value) = 0 Then
                        e.Value = ""
                    Else
                        e.Value = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol & Format(CSng(e.Value), "0.00")
                    End If
                Else
                    e.Value = ""
                End If
            ElseIf True = (StrComp(e.Column.DataField, "Delta", CompareMethod.Text) = 0 Or StrComp(e.Column.DataField, "Theta", CompareMethod.Text) = 0 Or StrComp(e.Column.DataField, "Gamma", CompareMethod.Text) = 0 Or StrComp(e.Column.DataField, "Vega", CompareMethod.Text) = 0 Or StrComp(e.Column.DataField, "IV", CompareMethod.Text) = 0) Then
                If IsNumeric(e.Value) Then
                    e.Value = Format(CSng(e.Value), "0.000")
                End If
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), TextDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & TextDescription, True)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog is filled from tdbPlans, and on OK each tdbPlans column's visibility is applied
    ''' and saved under INI_ITEM_COLUMN plus the column name. The same choices, matched by column
    ''' name, set tdbPositions visibility but are not saved.
    ''' </summary>
    Private Sub mnuConfigureGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConfigurePosition.Click
        Dim TextDescription As String = String.Empty

        Try


            Dim oColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim oIni As VTUtility100.CIni
            Dim oForm As VTUtility100.frmConfigureGrid

            oForm = New VTUtility100.frmConfigureGrid
            ' The second argument to Initialize is False here, the same as in
            ' mnuConfigurePrices_Click.
            oForm.Initialize(tdbPlans, False)

            If oForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                oIni = New VTUtility100.CIni(EvveRen.CDBUtils.ProfileDBPath(Me.moOTUtility.ProfileName), EvveRen.CDBUtils.INITableName)
                For Each oColumn In tdbPlans.Splits(0).DisplayColumns
                    oColumn.Visible = oForm.GetValue(oColumn.Name)
                    oIni.SaveData(INI_SECTION_UI, INI_ITEM_COLUMN & oColumn.Name, oColumn.Visible)
                Next
                'option lab grid
                For Each oColumn In tdbPositions.Splits(0).DisplayColumns
                    oColumn.Visible = oForm.GetValue(oColumn.Name)
                Next

                oIni.Dispose()
            End If

            ' The form is disposed whether or not the dialog returned OK.
            oForm.Dispose()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), TextDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & TextDescription, True)
        End Try
    End Sub

    ''' <summary>
    ''' This works like the positions menu but for tdbPrices. Each column's visibility is saved
    ''' under the INI_ITEM_PRICE_COLUMN prefix, so the price grid's settings are kept apart from the
    ''' plans grid.
    ''' </summary>
    Private Sub mnuConfigurePrices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConfigurePrices.Click
        Dim TextDescription As String = String.Empty


        Try


            Dim oColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim oIni As VTUtility100.CIni
            Dim oForm As VTUtility100.frmConfigureGrid

            oForm = New VTUtility100.frmConfigureGrid
            oForm.Initialize(tdbPrices, False)

            If oForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                oIni = New VTUtility100.CIni(EvveRen.CDBUtils.ProfileDBPath(Me.moOTUtility.ProfileName), EvveRen.CDBUtils.INITableName)
                For Each oColumn In tdbPrices.Splits(0).DisplayColumns
                    oColumn.Visible = oForm.GetValue(oColumn.Name)
                    oIni.SaveData(INI_SECTION_UI, INI_ITEM_PRICE_COLUMN & oColumn.Name, oColumn.Visible)
                Next

                oIni.Dispose()
            End If

            oForm.Dispose()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), TextDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & TextDescription, True)
        End Try
    End Sub


#End Region


#Region "Volatility Viewer Methods"

    ''' <summary>
    '''     Initializes the volatility viewer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitVolatilityViewer()

        Dim nIndex As Integer

        ' Series without option support leave the viewer untouched, including maoArrOptionParams
        ' and the scrollbar.
        If Not moDP.SupportsOptions Then Exit Sub

        'OK, we need to re-dim this array to be the same size as the new option data
        Dim aoOptionParams(moDP.NumRec - 1) As TypeOptionableHistoryRecord

        For nIndex = 0 To moDP.NumRec - 1
            moDP.OptionData.GetModeledDataRecord(moDP.ArrDate(nIndex), aoOptionParams(nIndex))
        Next

        maoArrOptionParams = aoOptionParams

        'set up the scroll bar
        sbVolatilityScrollbar.Minimum = 0
        ' The maximum runs 10 past the last bar; sbVolatilityScrollbarValueChanged clamps any
        ' value beyond it. The viewer opens on the newest bar.
        sbVolatilityScrollbar.Maximum = 10 + moDP.NumRec - 1
        mnVolatilityBar = moDP.NumRec - 1
        sbVolatilityScrollbar.Value = mnVolatilityBar

        mdVolatilityDate = moDP.ArrDate(mnVolatilityBar)

        sbAnimationSpeed.Minimum = 1
        sbAnimationSpeed.Maximum = 10
        sbAnimationSpeed.LargeChange = 1
        sbAnimationSpeed.SmallChange = 1

        ' The chart is set up before UpdateFormFields builds the first dataset for
        ' mdVolatilityDate.
        Initialize3dChart()

        UpdateFormFields()

    End Sub

    ''' <summary>
    '''     Called to reload the volatility dataset and display the 3D chart and its data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateFormFields()

        ' The picker is set from mdVolatilityDate before the dataset is rebuilt, so callers must
        ' update mdVolatilityDate first.
        dtVolatilityDate.Value = mdVolatilityDate

        BuildDataset()

    End Sub

#End Region

#Region "Scrollbar Handling"

    Private Sub sbVolatilityScrollbarValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbVolatilityScrollbar.ValueChanged
        Dim TextDescription As String = String.Empty

        Try
            ' Changes made while mbInit is set, or before a series is loaded, are ignored.
            If mbInit Then Exit Sub
            If moDP Is Nothing Then Exit Sub

            mnVolatilityBar = sbVolatilityScrollbar.Value

            ' With NumRec 250 the scrollbar maximum is 259, so a value of 255 is clamped to bar
            ' 249, the last date.
            If mnVolatilityBar > moDP.NumRec - 1 Then
                mnVolatilityBar = moDP.NumRec - 1
            End If

            mdVolatilityDate = moDP.ArrDate(mnVolatilityBar)

            UpdateFormFields()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), TextDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & TextDescription, True)
        End Try
    End Sub

#End Region

#Region "Date Picker Handling"

    Private Sub dtVolatilityDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtVolatilityDate.ValueChanged
        Dim TextDescription As String = String.Empty

        Try
            Dim nPos As Integer

            ' As for the scrollbar, a date set while the control is set up rebuilds nothing.
            If mbInit Then Exit Sub

            'e.g. user has selected an invalid date, warn the user and exit this sub
            nPos = Array.IndexOf(moDP.ArrDate, dtVolatilityDate.Value)

            If nPos < 0 Then
                MsgBox("There is no data available for the selected date", MsgBoxStyle.OkOnly, "Options Data")
                Exit Sub
            End If

            'positive here so update the current x axis position
            mnVolatilityBar = nPos
            mdVolatilityDate = moDP.ArrDate(mnVolatilityBar)
            UpdateFormFields()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), TextDescription)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & TextDescription, True)
        End Try
    End Sub

#End Region

#Region "3D Charting"

    Private Sub Initialize3dChart()

        ' The chart is a bar chart of IV over strike and time to expiration. The IV axis is fixed
        ' from 0 to 1 rather than scaled to each date's data.
        c1cVolatility3D.ChartGroups(0).ChartType = Chart3DTypeEnum.Bar
        c1cVolatility3D.ChartArea.AxisX.Title = "Strike Price"
        c1cVolatility3D.ChartArea.AxisY.Title = "Time to Expiration"
        c1cVolatility3D.ChartArea.AxisZ.Title = "IV"

        c1cVolatility3D.ChartArea.AxisZ.Min = 0
        c1cVolatility3D.ChartArea.AxisZ.Max = 1

    End Sub

#End Region


#End Region
End Class
