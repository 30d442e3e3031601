Imports DravoNo

''' <summary>
''' The trades of the Trade Throttle or a Trade Basket in a grid: whether each is traded, its symbol,
''' side, quantity, last price and the funds it needs. Quantities follow the allocation the window
''' sets (a percent of buying power per trade, or a basket's investment method); Submit hands the
''' ticked trades on (OnSubmitOrders), a double-click charts the symbol (OnChartSymbol).
''' </summary>
Public Class ctlThrottleOrders
    Inherits DravoNo.ctlBase

    Public Event OnChartSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Public Event OnSubmitOrders(ByVal colTrades As SortedList(Of String, TypeThrottleTrade), ByVal bCloseTrades As Boolean)

    Friend WithEvents grdTrades As DataGridView
    Friend WithEvents cmdSubmit As Button

    Private mcolTrades As New SortedList(Of String, TypeThrottleTrade)
    Private moDataManager As IDataManager
    Private msBroker As String
    Private msAccount As String
    Private mbBasket As Boolean
    Private mbCloseTrades As Boolean

    Public Sub New()
        grdTrades = New DataGridView
        cmdSubmit = New Button
        grdTrades.Name = "grdTrades"
        grdTrades.Dock = DockStyle.Fill
        grdTrades.AllowUserToAddRows = False
        grdTrades.AllowUserToDeleteRows = False
        grdTrades.RowHeadersVisible = False
        grdTrades.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdTrades.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        grdTrades.Columns.Add(New DataGridViewCheckBoxColumn() With {.Name = "Trade", .HeaderText = "Trade", .FillWeight = 50, .MinimumWidth = 45})
        For Each sName As String In New String() {"Symbol", "Side", "Quantity", "Last", "Funds"}
            grdTrades.Columns.Add(sName, sName)
            grdTrades.Columns(sName).ReadOnly = (sName <> "Quantity")
        Next
        ' Submit sits at the bottom right, where the window's own buttons leave room beside it.
        cmdSubmit.Name = "cmdSubmit"
        cmdSubmit.Dock = DockStyle.Right
        cmdSubmit.Width = 84
        cmdSubmit.Text = "Submit"
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 26}
        pnlButtons.Controls.Add(cmdSubmit)
        Me.Controls.Add(grdTrades)
        Me.Controls.Add(pnlButtons)
    End Sub

    Protected Overrides Sub TranslateForm()
        For Each oColumn As DataGridViewColumn In grdTrades.Columns
            oColumn.HeaderText = TL(oColumn.Name)
        Next
    End Sub

    ''' <summary>
    ''' The broker and account the trades go to; bBasket for a Trade Basket (its quantities come
    ''' from the investment method), bCloseTrades when the trades close positions.
    ''' </summary>
    Public Sub Initialize(ByVal oIni As VTUtility100.CIni, ByVal sBroker As String, ByVal sAccount As String, ByVal oDataManager As IDataManager, ByVal bBasket As Boolean, ByVal bCloseTrades As Boolean)
        msBroker = sBroker
        msAccount = sAccount
        moDataManager = oDataManager
        mbBasket = bBasket
        mbCloseTrades = bCloseTrades
        cmdSubmit.Text = If(bCloseTrades, TL("Close"), TL("Submit"))
        grdTrades.Columns("Quantity").ReadOnly = bBasket OrElse bCloseTrades
    End Sub

    ''' <summary>The account the trades go to, as the broker reports it now.</summary>
    Private Function Account() As IAccount
        Dim oBroker As IBrokerClient = VTUtility100.modUtilityMain.goBrokerManager.DefaultBroker
        If oBroker Is Nothing OrElse Not oBroker.AccountCollection.ContainsAccount(msAccount) Then Return Nothing
        Return oBroker.AccountCollection.Account(msAccount)
    End Function

    ''' <summary>
    ''' Shows the trades in place of those shown. A basket keeps each trade's own choice (bTrade);
    ''' the throttle's trades are all ticked.
    ''' </summary>
    Public Sub AddOrders(ByVal colTrades As SortedList(Of String, TypeThrottleTrade))
        mcolTrades = New SortedList(Of String, TypeThrottleTrade)
        For Each sKey As String In colTrades.Keys
            Dim t As TypeThrottleTrade = colTrades(sKey)
            If Not mbBasket Then t.bTrade = True
            mcolTrades.Add(sKey, t)
        Next
        ShowTrades()
    End Sub

    ''' <summary>The grid shows the trades: the rows are made again when the trades changed, else their values are updated.</summary>
    Private Sub ShowTrades()
        Dim bSame As Boolean = (grdTrades.Rows.Count = mcolTrades.Count)
        For nRow As Integer = 0 To grdTrades.Rows.Count - 1
            If Not bSame Then Exit For
            bSame = CStr(grdTrades.Rows(nRow).Tag) = mcolTrades.Keys(nRow)
        Next
        If Not bSame Then
            grdTrades.Rows.Clear()
            For Each sKey As String In mcolTrades.Keys
                grdTrades.Rows(grdTrades.Rows.Add()).Tag = sKey
            Next
        End If
        For Each oRow As DataGridViewRow In grdTrades.Rows
            Dim t As TypeThrottleTrade = mcolTrades(CStr(oRow.Tag))
            SetCell(oRow, "Trade", t.bTrade)
            SetCell(oRow, "Symbol", t.oSymbol.sSymbol)
            SetCell(oRow, "Side", If(t.bLong, TL("Long"), TL("Short")))
            SetCell(oRow, "Quantity", t.nQuantity)
            SetCell(oRow, "Last", Math.Round(t.dLastPrice, 4))
            SetCell(oRow, "Funds", Math.Round(t.dFundsNeeded, 2))
        Next
    End Sub

    ''' <summary>A cell takes the value unless the user is editing it.</summary>
    Private Sub SetCell(ByVal oRow As DataGridViewRow, ByVal sColumn As String, ByVal oValue As Object)
        Dim oCell As DataGridViewCell = oRow.Cells(sColumn)
        If oCell.IsInEditMode OrElse Object.Equals(oCell.Value, oValue) Then Exit Sub
        oCell.Value = oValue
    End Sub

    ''' <summary>The ticks and quantities the user sets are the trades'.</summary>
    Private Sub grdTrades_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdTrades.CellValueChanged
        If e.RowIndex < 0 OrElse grdTrades.Rows(e.RowIndex).Tag Is Nothing Then Exit Sub
        Dim sKey As String = CStr(grdTrades.Rows(e.RowIndex).Tag)
        Dim t As TypeThrottleTrade = mcolTrades(sKey)
        Dim oValue As Object = grdTrades.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        Dim nQuantity As Integer
        Select Case grdTrades.Columns(e.ColumnIndex).Name
            Case "Trade"
                t.bTrade = CBool(oValue)
            Case "Quantity"
                If Not Integer.TryParse(Convert.ToString(oValue), nQuantity) Then Exit Sub
                t.nQuantity = nQuantity
                t.dFundsNeeded = Math.Abs(t.nQuantity * t.dLastPrice)
            Case Else
                Exit Sub
        End Select
        mcolTrades(sKey) = t
    End Sub

    ''' <summary>A tick counts at once, not when the cell is left.</summary>
    Private Sub grdTrades_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdTrades.CurrentCellDirtyStateChanged
        If TypeOf grdTrades.CurrentCell Is DataGridViewCheckBoxCell Then grdTrades.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>Takes each trade's last price from the data manager, with the funds it needs.</summary>
    Public Sub UpdateLastPrices()
        Dim dTime As Date
        If moDataManager Is Nothing Then Exit Sub
        For Each sKey As String In New List(Of String)(mcolTrades.Keys)
            Dim t As TypeThrottleTrade = mcolTrades(sKey)
            Dim dLast As Double = moDataManager.GetRTFieldValue(t.oSymbol.sSymbol, t.oSymbol.sCountry, t.oSymbol.sExchange, t.oSymbol.nSymbolType, enuField.enuFieldLast, True, dTime)
            If dLast > 0 Then
                t.dLastPrice = dLast
                t.dFundsNeeded = Math.Abs(t.nQuantity * dLast)
                mcolTrades(sKey) = t
            End If
        Next
        ShowTrades()
    End Sub

    ''' <summary>
    ''' The throttle's capital: the account's buying power and what its positions hold, as the
    ''' throttle sizes its trades.
    ''' </summary>
    Private Function ThrottleCapital() As Double
        Dim oAccount As IAccount = Account()
        If oAccount Is Nothing Then Return 0
        Return oAccount.CurrentBP + Math.Abs(oAccount.LongPositionsValue) + Math.Abs(oAccount.ShortPositionsValue)
    End Function

    ''' <summary>Each trade's quantity becomes fPercent of the throttle's capital at its last price.</summary>
    Public Sub ModifyPercentAllocation(ByVal fPercent As Single)
        Dim dCapital As Double = ThrottleCapital()
        For Each sKey As String In New List(Of String)(mcolTrades.Keys)
            Dim t As TypeThrottleTrade = mcolTrades(sKey)
            If t.dLastPrice > 0 Then t.nQuantity = CInt(Math.Floor(dCapital * fPercent / 100 / t.dLastPrice))
            t.dFundsNeeded = Math.Abs(t.nQuantity * t.dLastPrice)
            mcolTrades(sKey) = t
        Next
        ShowTrades()
    End Sub

    ''' <summary>
    ''' Spreads fTotalAllocation percent of the throttle's capital evenly over the ticked trades (in
    ''' lots of nIncrements when bIncrements; a trade too small for one lot keeps its odd lot when
    ''' bOddLots); returns the percent each trade gets.
    ''' </summary>
    Public Function UseAllBP(ByVal fTotalAllocation As Single, ByVal bIncrements As Boolean, ByVal nIncrements As Integer, ByVal bOddLots As Boolean) As Single
        Dim nTrades As Integer = mcolTrades.Values.Where(Function(t) t.bTrade).Count()
        If nTrades = 0 Then Return 0
        Dim fPercent As Single = fTotalAllocation / nTrades
        ModifyPercentAllocation(fPercent)
        If bIncrements AndAlso nIncrements > 0 Then
            For Each sKey As String In New List(Of String)(mcolTrades.Keys)
                Dim t As TypeThrottleTrade = mcolTrades(sKey)
                Dim nLots As Integer = (t.nQuantity \ nIncrements) * nIncrements
                If nLots > 0 OrElse Not bOddLots Then t.nQuantity = nLots
                t.dFundsNeeded = Math.Abs(t.nQuantity * t.dLastPrice)
                mcolTrades(sKey) = t
            Next
            ShowTrades()
        End If
        Return fPercent
    End Function

    ''' <summary>
    ''' Sets a basket's quantities by its investment method: an amount or a percent of the account's
    ''' buying power, for each symbol or shared by the ticked ones; rounded down to lots of nRoundTo
    ''' when bRound. The trades that close positions keep the positions' quantities.
    ''' </summary>
    Public Sub UpdateQuantities(ByVal nMethod As ITradePlanManager.enuInvestmentMethod, ByVal fValue As Single, ByVal bRound As Boolean, ByVal nRoundTo As Integer)
        Dim oAccount As IAccount = Account()
        Dim dBuyingPower As Double = If(oAccount Is Nothing, 0, oAccount.CurrentBP)
        Dim nTrades As Integer = mcolTrades.Values.Where(Function(t) t.bTrade).Count()
        Dim dPerSymbol As Double
        If mbCloseTrades Then Exit Sub
        Select Case nMethod
            Case ITradePlanManager.enuInvestmentMethod.DollarAmountPerSymbol
                dPerSymbol = fValue
            Case ITradePlanManager.enuInvestmentMethod.DollarAmountPerBasket
                dPerSymbol = If(nTrades = 0, 0, fValue / nTrades)
            Case ITradePlanManager.enuInvestmentMethod.PercentOfBPPerSymbol
                dPerSymbol = dBuyingPower * fValue / 100
            Case ITradePlanManager.enuInvestmentMethod.PercentOfBPPerBasket
                dPerSymbol = If(nTrades = 0, 0, dBuyingPower * fValue / 100 / nTrades)
        End Select
        For Each sKey As String In New List(Of String)(mcolTrades.Keys)
            Dim t As TypeThrottleTrade = mcolTrades(sKey)
            t.nQuantity = If(t.dLastPrice > 0, CInt(Math.Floor(dPerSymbol / t.dLastPrice)), 0)
            If bRound AndAlso nRoundTo > 0 Then t.nQuantity = (t.nQuantity \ nRoundTo) * nRoundTo
            t.dFundsNeeded = Math.Abs(t.nQuantity * t.dLastPrice)
            mcolTrades(sKey) = t
        Next
        ShowTrades()
    End Sub

    ''' <summary>Every trade takes the side.</summary>
    Public Sub SetDirection(ByVal bLong As Boolean)
        For Each sKey As String In New List(Of String)(mcolTrades.Keys)
            Dim t As TypeThrottleTrade = mcolTrades(sKey)
            t.bLong = bLong
            mcolTrades(sKey) = t
        Next
        ShowTrades()
    End Sub

    ''' <summary>Shows only the tick, symbol, side and quantity columns.</summary>
    Public Sub CompactDisplay(ByVal bCompact As Boolean)
        grdTrades.Columns("Last").Visible = Not bCompact
        grdTrades.Columns("Funds").Visible = Not bCompact
    End Sub

    ''' <summary>The ticked trades' symbols.</summary>
    Public Sub GetTradesToClose(ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType)
        Dim colTicked As List(Of TypeThrottleTrade) = TickedTrades().Values.ToList()
        ReDim asSymbol(colTicked.Count - 1)
        ReDim asCountry(colTicked.Count - 1)
        ReDim asExchange(colTicked.Count - 1)
        ReDim anSymbolType(colTicked.Count - 1)
        For i As Integer = 0 To colTicked.Count - 1
            asSymbol(i) = colTicked(i).oSymbol.sSymbol
            asCountry(i) = colTicked(i).oSymbol.sCountry
            asExchange(i) = colTicked(i).oSymbol.sExchange
            anSymbolType(i) = colTicked(i).oSymbol.nSymbolType
        Next
    End Sub

    Private Function TickedTrades() As SortedList(Of String, TypeThrottleTrade)
        Dim colTicked As New SortedList(Of String, TypeThrottleTrade)
        grdTrades.EndEdit()
        For Each sKey As String In mcolTrades.Keys
            If mcolTrades(sKey).bTrade Then colTicked.Add(sKey, mcolTrades(sKey))
        Next
        Return colTicked
    End Function

    ''' <summary>The ticked trades are handed on; with none ticked the user is told.</summary>
    Private Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSubmit.Click
        Dim colTicked As SortedList(Of String, TypeThrottleTrade) = TickedTrades()
        If colTicked.Count = 0 Then
            MsgBox(TL("No symbol is selected."), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, TL("Select Symbols"))
            Exit Sub
        End If
        RaiseEvent OnSubmitOrders(colTicked, mbCloseTrades)
    End Sub

    Private Sub grdTrades_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdTrades.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Dim t As TypeThrottleTrade = mcolTrades(CStr(grdTrades.Rows(e.RowIndex).Tag))
        RaiseEvent OnChartSymbol(t.oSymbol.sSymbol, t.oSymbol.sCountry, t.oSymbol.sExchange, t.oSymbol.nSymbolType)
    End Sub

End Class
