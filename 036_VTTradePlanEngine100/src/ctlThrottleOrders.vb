Imports DravoNo

''' <summary>
''' The trades of the Trade Throttle or a Trade Basket in a grid: symbol, side, quantity, last
''' price and the funds each needs. Quantities follow the allocation the window sets (a percent of
''' buying power per trade, or an investment method); Submit hands the ticked trades on
''' (OnSubmitOrders), a double-click charts the symbol (OnChartSymbol).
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
    Private mdBuyingPower As Double

    Public Sub New()
        grdTrades = New DataGridView
        cmdSubmit = New Button
        grdTrades.Dock = DockStyle.Fill
        grdTrades.AllowUserToAddRows = False
        grdTrades.AllowUserToDeleteRows = False
        grdTrades.RowHeadersVisible = False
        grdTrades.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdTrades.Columns.Add(New DataGridViewCheckBoxColumn() With {.Name = "Trade", .HeaderText = "Trade"})
        For Each sName As String In New String() {"Symbol", "Side", "Quantity", "Last", "Funds"}
            grdTrades.Columns.Add(sName, sName)
            grdTrades.Columns(sName).ReadOnly = (sName <> "Quantity")
        Next
        cmdSubmit.Dock = DockStyle.Bottom
        cmdSubmit.Text = "Submit"
        Me.Controls.Add(grdTrades)
        Me.Controls.Add(cmdSubmit)
    End Sub

    ''' <summary>The broker and account the trades go to; bBasket for a Trade Basket, bCloseTrades when the trades close positions.</summary>
    Public Sub Initialize(ByVal oIni As VTUtility100.CIni, ByVal sBroker As String, ByVal sAccount As String, ByVal oDataManager As IDataManager, ByVal bBasket As Boolean, ByVal bCloseTrades As Boolean)
        msBroker = sBroker
        msAccount = sAccount
        moDataManager = oDataManager
        mbBasket = bBasket
        mbCloseTrades = bCloseTrades
        cmdSubmit.Text = If(bCloseTrades, TL("Close"), TL("Submit"))
        If goBrokerManager IsNot Nothing AndAlso goBrokerManager.DefaultBroker IsNot Nothing AndAlso goBrokerManager.DefaultBroker.AccountCollection.ContainsAccount(sAccount) Then
            mdBuyingPower = goBrokerManager.DefaultBroker.AccountCollection.Account(sAccount).StockBuyingPower
        End If
    End Sub

    Private Shared ReadOnly Property goBrokerManager() As IBrokerManager
        Get
            Return VTUtility100.modUtilityMain.goBrokerManager
        End Get
    End Property

    ''' <summary>Shows the trades (replacing those shown).</summary>
    Public Sub AddOrders(ByVal colTrades As SortedList(Of String, TypeThrottleTrade))
        mcolTrades = New SortedList(Of String, TypeThrottleTrade)(colTrades)
        ShowTrades()
    End Sub

    Private Sub ShowTrades()
        grdTrades.Rows.Clear()
        For Each sKey As String In mcolTrades.Keys
            Dim t As TypeThrottleTrade = mcolTrades(sKey)
            Dim nRow As Integer = grdTrades.Rows.Add(True, t.oSymbol.sSymbol, If(t.bLong, TL("Long"), TL("Short")), t.nQuantity, t.dLastPrice, Math.Round(t.nQuantity * t.dLastPrice, 2))
            grdTrades.Rows(nRow).Tag = sKey
        Next
    End Sub

    ''' <summary>Takes each trade's last price from the data manager and shows it with the funds it needs.</summary>
    Public Sub UpdateLastPrices()
        If moDataManager Is Nothing Then Exit Sub
        For Each sKey As String In New List(Of String)(mcolTrades.Keys)
            Dim t As TypeThrottleTrade = mcolTrades(sKey)
            Dim oData As IOTRTData = moDataManager.GetDataObject(t.oSymbol.sSymbol, t.oSymbol.sCountry, t.oSymbol.sExchange, t.oSymbol.nSymbolType)
            If oData Is Nothing Then Continue For
            Dim dLast As Double = oData.GetRTFieldDouble(enuField.enuFieldLast)
            If dLast > 0 Then
                t.dLastPrice = dLast
                t.dFundsNeeded = Math.Abs(t.nQuantity * dLast)
                mcolTrades(sKey) = t
            End If
        Next
        ShowTrades()
    End Sub

    ''' <summary>Each trade's quantity becomes fPercent of the buying power at its last price.</summary>
    Public Sub ModifyPercentAllocation(ByVal fPercent As Single)
        For Each sKey As String In New List(Of String)(mcolTrades.Keys)
            Dim t As TypeThrottleTrade = mcolTrades(sKey)
            If t.dLastPrice > 0 Then t.nQuantity = CInt(Math.Floor(mdBuyingPower * fPercent / 100 / t.dLastPrice))
            t.dFundsNeeded = Math.Abs(t.nQuantity * t.dLastPrice)
            mcolTrades(sKey) = t
        Next
        ShowTrades()
    End Sub

    ''' <summary>
    ''' Spreads fTotalAllocation percent of the buying power evenly over the trades (in lots of
    ''' nIncrements when bIncrements, an odd lot kept when bOddLots allows it); the percent per
    ''' trade.
    ''' </summary>
    Public Function UseAllBP(ByVal fTotalAllocation As Single, ByVal bIncrements As Boolean, ByVal nIncrements As Integer, ByVal bOddLots As Boolean) As Single
        If mcolTrades.Count = 0 Then Return 0
        Dim fPercent As Single = fTotalAllocation / mcolTrades.Count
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

    ''' <summary>Sets the quantities by investment method: money or a percent of buying power, per symbol or for the whole basket; rounded down to lots of nRoundTo when bRound.</summary>
    Public Sub UpdateQuantities(ByVal nMethod As ITradePlanManager.enuInvestmentMethod, ByVal fValue As Single, ByVal bRound As Boolean, ByVal nRoundTo As Integer)
        Dim dPerSymbol As Double
        Select Case nMethod
            Case ITradePlanManager.enuInvestmentMethod.DollarAmountPerSymbol
                dPerSymbol = fValue
            Case ITradePlanManager.enuInvestmentMethod.DollarAmountPerBasket
                dPerSymbol = If(mcolTrades.Count = 0, 0, fValue / mcolTrades.Count)
            Case ITradePlanManager.enuInvestmentMethod.PercentOfBPPerSymbol
                dPerSymbol = mdBuyingPower * fValue / 100
            Case ITradePlanManager.enuInvestmentMethod.PercentOfBPPerBasket
                dPerSymbol = If(mcolTrades.Count = 0, 0, mdBuyingPower * fValue / 100 / mcolTrades.Count)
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

    ''' <summary>Shows only the symbol, side and quantity columns.</summary>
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
        For Each oRow As DataGridViewRow In grdTrades.Rows
            If CBool(oRow.Cells("Trade").Value) Then
                Dim sKey As String = CStr(oRow.Tag)
                Dim t As TypeThrottleTrade = mcolTrades(sKey)
                Dim nQuantity As Integer
                If Integer.TryParse(Convert.ToString(oRow.Cells("Quantity").Value), nQuantity) Then t.nQuantity = nQuantity
                colTicked.Add(sKey, t)
            End If
        Next
        Return colTicked
    End Function

    Private Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSubmit.Click
        Dim colTicked As SortedList(Of String, TypeThrottleTrade) = TickedTrades()
        If colTicked.Count > 0 Then RaiseEvent OnSubmitOrders(colTicked, mbCloseTrades)
    End Sub

    Private Sub grdTrades_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdTrades.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Dim t As TypeThrottleTrade = mcolTrades(CStr(grdTrades.Rows(e.RowIndex).Tag))
        RaiseEvent OnChartSymbol(t.oSymbol.sSymbol, t.oSymbol.sCountry, t.oSymbol.sExchange, t.oSymbol.nSymbolType)
    End Sub

End Class
