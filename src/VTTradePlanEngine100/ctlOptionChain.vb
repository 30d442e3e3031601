Imports DravoNo
Imports VTUtility100.modOptionsUtils

''' <summary>
''' A symbol's option chain: one line per contract (expiration, strike, call or put, bid, ask, last,
''' volume, open interest, implied volatility, delta), the quantity held in it (Position) and the
''' quantity chosen to trade (Trade, in the units the prices grid shows: the position's quantity
''' over the contract's unit; negative to sell). The contracts chosen are kept as positions keyed by
''' their option symbol (BuildOptionName, the OCC form of the chain's contracts) and the underlier by
''' its symbol; each change raises SelectedContract with them.
''' </summary>
Public Class ctlOptionChain
    Inherits DravoNo.ctlBase

    ''' <summary>The positions chosen in the chain (and the underlier added beside them), by key.</summary>
    Public Event SelectedContract(ByVal colPositions As SortedList(Of String, CPositionInfo))

    Friend WithEvents grdChain As DataGridView

    Private moDP As CNSDPBase
    Private mnRec As Integer
    Private mcolHeld As New List(Of CPositionInfo)
    Private mcolChosen As New SortedList(Of String, CPositionInfo)
    Private mbShowing As Boolean

    Public Sub New()
        grdChain = New DataGridView
        grdChain.Dock = DockStyle.Fill
        grdChain.AllowUserToAddRows = False
        grdChain.AllowUserToDeleteRows = False
        grdChain.RowHeadersVisible = False
        grdChain.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdChain.MultiSelect = False
        For Each sName As String In New String() {"Expiration", "Strike", "Type", "Bid", "Ask", "Last", "Volume", "OpenInt", "IV", "Delta", "Position", "Trade"}
            grdChain.Columns(grdChain.Columns.Add(sName, sName)).ReadOnly = (sName <> "Trade")
        Next
        Me.Controls.Add(grdChain)
    End Sub

    Protected Overrides Sub TranslateForm()
        For Each oColumn As DataGridViewColumn In grdChain.Columns
            oColumn.HeaderText = TL(oColumn.Name)
        Next
    End Sub

    ''' <summary>
    ''' Shows the chain of the series at record nRec. aoPositions are the contracts to trade (a
    ''' found strategy's legs), which SelectedContract reports at once; colPositions are those held
    ''' (shown under Position) with any not yet traded.
    ''' </summary>
    Public Sub Initialize(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal aoPositions() As CPositionInfo, ByVal colPositions As List(Of CPositionInfo))
        moDP = oDP
        mnRec = nRec
        mcolHeld = New List(Of CPositionInfo)
        mcolChosen = New SortedList(Of String, CPositionInfo)
        If colPositions IsNot Nothing Then
            For Each oPosition As CPositionInfo In colPositions
                If oPosition.Open Then
                    mcolHeld.Add(oPosition)
                Else
                    mcolChosen(PositionKey(oPosition)) = oPosition
                End If
            Next
        End If
        If aoPositions IsNot Nothing Then
            For Each oPosition As CPositionInfo In aoPositions
                mcolChosen(PositionKey(oPosition)) = oPosition
            Next
        End If
        ShowChain()
        If aoPositions IsNot Nothing Then RaiseEvent SelectedContract(mcolChosen)
    End Sub

    ''' <summary>Shows the chain again with its latest quotes (as of dQuoteTime), keeping the quantities.</summary>
    Public Sub RefreshChain(ByVal dQuoteTime As Date)
        ShowChain()
    End Sub

    ''' <summary>The key of a position: the option symbol of its contract, or the underlier's symbol.</summary>
    Public Shared Function PositionKey(ByVal oPosition As CPositionInfo) As String
        If oPosition.Contract Is Nothing Then Return oPosition.Symbol
        With oPosition.Contract
            Return BuildOptionName(.Call, .UnderlyingSymbol, .ExpirationDate, .StrikePrice)
        End With
    End Function

    Private Sub ShowChain()
        Dim nFirst As Integer = If(grdChain.FirstDisplayedScrollingRowIndex > 0, grdChain.FirstDisplayedScrollingRowIndex, 0)
        mbShowing = True
        Try
            grdChain.Rows.Clear()
            If moDP Is Nothing OrElse moDP.OptionData Is Nothing OrElse Not moDP.OptionData.HasChain Then Exit Sub
            For Each bCall As Boolean In New Boolean() {True, False}
                For Each kvExpiration As KeyValuePair(Of Date, IOptionContract()) In moDP.OptionData.GetSortedChainGroupedByDate(bCall, Date.MaxValue)
                    For Each oContract As IOptionContract In kvExpiration.Value.OrderBy(Function(o) o.Contract.StrikePrice)
                        Dim oOption As IOption = oContract.Contract
                        Dim nRow As Integer = grdChain.Rows.Add(oOption.ExpirationDate.ToShortDateString(), oOption.StrikePrice, If(oOption.Call, TL("Call"), TL("Put")), _
                                          oContract.Bid, oContract.Ask, oContract.Last, oContract.Volume, oContract.OpenInterest, oContract.IV, oContract.Delta, _
                                          Units(mcolHeld, oOption), Units(mcolChosen.Values, oOption))
                        grdChain.Rows(nRow).Tag = oContract
                    Next
                Next
            Next
            If nFirst < grdChain.Rows.Count Then grdChain.FirstDisplayedScrollingRowIndex = nFirst
        Finally
            mbShowing = False
        End Try
    End Sub

    ''' <summary>The quantity, over the contract's unit, that the positions hold in the option.</summary>
    Private Shared Function Units(ByVal colPositions As IEnumerable(Of CPositionInfo), ByVal oOption As IOption) As Integer
        Dim fQuantity As Single
        For Each oPosition As CPositionInfo In colPositions
            If oPosition.Contract IsNot Nothing AndAlso SameOption(oPosition.Contract, oOption.ExpirationDate, oOption.StrikePrice, oOption.Call) Then fQuantity += oPosition.Quantity
        Next
        Return CInt(fQuantity / Math.Max(oOption.Unit, 1))
    End Function

    Private Shared Function SameOption(ByVal oOption As IOption, ByVal dExpiration As Date, ByVal fStrike As Single, ByVal bCall As Boolean) As Boolean
        Return oOption.ExpirationDate.Date = dExpiration.Date AndAlso oOption.StrikePrice = fStrike AndAlso oOption.Call = bCall
    End Function

    ''' <summary>The contract of the selected line (Nothing for none).</summary>
    Public ReadOnly Property SelectedOption() As IOptionContract
        Get
            If grdChain.SelectedRows.Count = 0 Then Return Nothing
            Return TryCast(grdChain.SelectedRows(0).Tag, IOptionContract)
        End Get
    End Property

    ''' <summary>Selects the first contract of the expiration and strike and brings it into view.</summary>
    Public Sub SelectOption(ByVal dExpiration As Date, ByVal dStrike As Double)
        For Each oRow As DataGridViewRow In grdChain.Rows
            Dim oContract As IOptionContract = TryCast(oRow.Tag, IOptionContract)
            If oContract IsNot Nothing AndAlso oContract.Contract.ExpirationDate.Date = dExpiration.Date AndAlso oContract.Contract.StrikePrice = CSng(dStrike) Then
                grdChain.ClearSelection()
                oRow.Selected = True
                grdChain.FirstDisplayedScrollingRowIndex = oRow.Index
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Sets the quantity to trade in a contract (over its unit; 0 drops it) and reports the positions when it changed.</summary>
    Public Sub UpdateOptionQuantity(ByVal dExpiration As Date, ByVal fStrike As Single, ByVal bCall As Boolean, ByVal nQuantity As Integer)
        For Each oRow As DataGridViewRow In grdChain.Rows
            Dim oContract As IOptionContract = TryCast(oRow.Tag, IOptionContract)
            If oContract IsNot Nothing AndAlso SameOption(oContract.Contract, dExpiration, fStrike, bCall) Then
                If SetQuantity(oContract, nQuantity) Then
                    mbShowing = True
                    oRow.Cells("Trade").Value = nQuantity
                    mbShowing = False
                    RaiseEvent SelectedContract(mcolChosen)
                End If
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes the chosen position in the contract nQuantity units (bought above 0, sold below, none
    ''' at 0), entered at the ask when bought and the bid when sold. True when it changed.
    ''' </summary>
    Private Function SetQuantity(ByVal oContract As IOptionContract, ByVal nQuantity As Integer) As Boolean
        Dim oOption As IOption = oContract.Contract
        Dim sKey As String = BuildOptionName(oOption.Call, oOption.UnderlyingSymbol, oOption.ExpirationDate, oOption.StrikePrice)
        Dim fQuantity As Single = nQuantity * Math.Max(oOption.Unit, 1)
        Dim oPosition As CPositionInfo = Nothing

        If mcolChosen.TryGetValue(sKey, oPosition) AndAlso oPosition.Quantity = fQuantity Then Return False
        If Not mcolChosen.ContainsKey(sKey) AndAlso nQuantity = 0 Then Return False
        If nQuantity = 0 Then
            mcolChosen.Remove(sKey)
            Return True
        End If
        If oPosition Is Nothing Then
            oPosition = New CPositionInfo(DailyOf(moDP), False)
            oPosition.Symbol = oOption.Symbol
            oPosition.Country = moDP.Country
            oPosition.Exchange = moDP.Exchange
            oPosition.SymbolType = enuSymbolType.enuSymbolTypeOption
            oPosition.OrderClass = If(oOption.Call, IOrder.enuOrderClass.enuCall, IOrder.enuOrderClass.enuPut)
            oPosition.Contract = oOption
            oPosition.Bid = oContract.Bid
            oPosition.Ask = oContract.Ask
            oPosition.Volume = oContract.PrevVolume
            oPosition.IVActual = oContract.IV
            oPosition.StockPriceAtEntry = If(mnRec >= 0 AndAlso mnRec < moDP.NumRec, moDP.Close(mnRec), moDP.Close(moDP.NumRec - 1))
            mcolChosen.Add(sKey, oPosition)
        End If
        oPosition.Quantity = fQuantity
        oPosition.EntryPrice = If(nQuantity > 0, oContract.Ask, oContract.Bid)
        If oPosition.EntryPrice <= 0 Then oPosition.EntryPrice = oContract.Last
        Return True
    End Function

    Private Shared Function DailyOf(ByVal oDP As CNSDPBase) As CNSDPBase
        If oDP.Periodicity = enuPeriodicity.enuPeriodDaily AndAlso oDP.Compression = 1 Then Return oDP
        Return If(oDP.GetDP(enuDPConfirmation.enuDPConfirmationTimeFrame, enuPeriodicity.enuPeriodDaily, 1), oDP)
    End Function

    ''' <summary>A quantity typed into a line's Trade cell: the contract's chosen position follows it.</summary>
    Private Sub grdChain_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdChain.CellValueChanged
        Dim nQuantity As Integer
        If mbShowing OrElse e.RowIndex < 0 OrElse grdChain.Columns(e.ColumnIndex).Name <> "Trade" Then Exit Sub
        Dim oContract As IOptionContract = TryCast(grdChain.Rows(e.RowIndex).Tag, IOptionContract)
        If oContract Is Nothing Then Exit Sub
        If Not Integer.TryParse(CStr(grdChain.Rows(e.RowIndex).Cells(e.ColumnIndex).Value), nQuantity) Then nQuantity = 0
        If SetQuantity(oContract, nQuantity) Then RaiseEvent SelectedContract(mcolChosen)
    End Sub

    ''' <summary>Only whole numbers (a minus to sell) can be typed as a quantity.</summary>
    Private Sub grdChain_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles grdChain.EditingControlShowing
        RemoveHandler e.Control.KeyPress, AddressOf Quantity_KeyPress
        AddHandler e.Control.KeyPress, AddressOf Quantity_KeyPress
    End Sub

    Private Sub Quantity_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "-"c AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

End Class
