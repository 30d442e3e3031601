Imports DravoNo
Imports EvveRen

''' <summary>
''' Positions (View &gt; Positions in the main window): the trade summary (ctlTradeSummary) of a symbol
''' of the broker's default account, with its trade plan's pending orders, its open and executed
''' orders and its open and closed positions. The symbols offered are those the account holds
''' positions, orders or a trade plan in. The window follows the broker's order and position events.
''' </summary>
Public Class frmTradeSummary
    Inherits DravoNo.frmBase
    Implements IOrderEventsNotify, IPositionEventsNotify

    Friend WithEvents lblSymbol As Label
    Friend WithEvents cmbSymbols As ComboBox
    Friend WithEvents ctlTradeSummary As ctlTradeSummary

    Private moManager As ITradePlanManager
    Private moClient As IBrokerClient
    Private moDataManager As IDataManager
    Private moOTUtility As IOTUtility
    ''' <summary>
    ''' Filled by AdviseOrderEvents and AdvisePositionEvents in Initialize, and passed back to the
    ''' Unadvise calls when the window closes.
    ''' </summary>
    Private msOrderHandle As String
    Private msPositionHandle As String
    ''' <summary>
    ''' Kept in step with cmbSymbols: item i of the combo is the display text of mcolSymbols(i),
    ''' because the combo is filled from this list in order.
    ''' </summary>
    Private ReadOnly mcolSymbols As New List(Of tSymbol)
    ''' <summary>
    ''' True while a refresh is queued, so a burst of broker events gives one refresh.
    ''' </summary>
    Private mbRefreshPending As Boolean

    Public Sub New()
        lblSymbol = New Label
        cmbSymbols = New ComboBox
        ctlTradeSummary = New ctlTradeSummary

        Me.SuspendLayout()
        lblSymbol.SetBounds(8, 10, 60, 20)
        cmbSymbols.SetBounds(70, 6, 200, 21)
        cmbSymbols.DropDownStyle = ComboBoxStyle.DropDownList
        cmbSymbols.Name = "cmbSymbols"
        ctlTradeSummary.SetBounds(4, 34, 560, 262)
        ctlTradeSummary.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        ctlTradeSummary.Name = "ctlTradeSummary"
        Me.Controls.AddRange(New Control() {lblSymbol, cmbSymbols, ctlTradeSummary})
        Me.ClientSize = New Size(568, 300)
        Me.Name = "frmTradeSummary"
        Me.ResumeLayout(False)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Positions")
        lblSymbol.Text = TL("Symbol:")
    End Sub

    ''' <summary>Takes the broker's account and the trade plans of the manager, and shows its first symbol.</summary>
    Public Sub Initialize(ByVal oManager As ITradePlanManager, ByVal oClient As IBrokerClient, ByVal oDataManager As IDataManager, ByVal oOTUtility As IOTUtility)
        moManager = oManager
        moClient = oClient
        moDataManager = oDataManager
        moOTUtility = oOTUtility
        ' Events are followed before the first listing, so any change from then on queues a
        ' refresh.
        moClient.AdviseOrderEvents(Me, msOrderHandle)
        moClient.AdvisePositionEvents(Me, msPositionHandle)
        RefreshSymbols()
    End Sub

    Private ReadOnly Property Account() As String
        Get
            ' Read from the broker's default account on every use.
            Return moClient.DefaultAccount.AccountName
        End Get
    End Property

    ''' <summary>Lists the account's symbols again, keeping the one shown when it is still there.</summary>
    Private Sub RefreshSymbols()
        ' The shown text is taken before the list is rebuilt; with nothing selected it is Nothing.
        Dim sShown As String = CStr(cmbSymbols.SelectedItem)
        Dim asSymbols() As String = Nothing, asCountries() As String = Nothing, asExchanges() As String = Nothing
        Dim anSymbolTypes() As enuSymbolType = Nothing

        mcolSymbols.Clear()
        ' GetSymbols fills the arrays and returns their count, so a count of 0 runs no pass. Each
        ' source reuses the same arrays.
        For i As Integer = 0 To moClient.OpenPositionCollection.GetSymbols(Account, asSymbols, asCountries, asExchanges, anSymbolTypes) - 1
            AddSymbol(asSymbols(i), asCountries(i), asExchanges(i), anSymbolTypes(i))
        Next
        For i As Integer = 0 To moClient.HistPositionCollection.GetSymbols(Account, asSymbols, asCountries, asExchanges, anSymbolTypes) - 1
            AddSymbol(asSymbols(i), asCountries(i), asExchanges(i), anSymbolTypes(i))
        Next
        ' Orders count by their underlyer, so an option order lists its underlying symbol.
        For Each oOrder As IOrder In moClient.OpenOrderCollection.OrdersByAccount(Account).Concat(moClient.HistOrderCollection.OrdersByAccount(Account))
            AddSymbol(oOrder.UnderlyerSymbol, oOrder.UnderlyerCountry, oOrder.UnderlyerExchange, oOrder.UnderlyerSymbolType)
        Next
        For i As Integer = 0 To moManager.ActiveTradeplanSymbols(Account, asSymbols, asCountries, asExchanges, anSymbolTypes) - 1
            AddSymbol(asSymbols(i), asCountries(i), asExchanges(i), anSymbolTypes(i))
        Next
        ' Sorted by symbol text, ignoring case. Entries with the same symbol keep the display text
        ' they got from the order in which they were added.
        mcolSymbols.Sort(Function(a, b) String.Compare(a.sSymbol, b.sSymbol, StringComparison.OrdinalIgnoreCase))

        cmbSymbols.BeginUpdate()
        cmbSymbols.Items.Clear()
        For Each tSymbol As tSymbol In mcolSymbols
            cmbSymbols.Items.Add(tSymbol.sDisplaySymbol)
        Next
        cmbSymbols.EndUpdate()
        ' With no symbols, the summary is cleared.
        If cmbSymbols.Items.Count = 0 Then
            ShowSymbol(Nothing)
        ElseIf sShown IsNot Nothing AndAlso cmbSymbols.Items.Contains(sShown) Then
            ' The shown symbol stays selected. ShowSymbol runs directly if the combo already shows
            ' it; otherwise setting SelectedItem raises SelectedIndexChanged, which calls it.
            If CStr(cmbSymbols.SelectedItem) = sShown Then ShowSymbol(mcolSymbols(cmbSymbols.SelectedIndex)) Else cmbSymbols.SelectedItem = sShown
        Else
            ' Otherwise the first symbol in sorted order is shown.
            cmbSymbols.SelectedIndex = 0
        End If
    End Sub

    Private Sub AddSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        Dim tSymbol As tSymbol
        ' Nothing or empty symbols are skipped.
        If String.IsNullOrEmpty(sSymbol) Then Exit Sub
        ' An entry equal in all four fields is added only once.
        If mcolSymbols.Exists(Function(t) t.sSymbol = sSymbol AndAlso t.sCountry = sCountry AndAlso t.sExchange = sExchange AndAlso t.nSymbolType = nSymbolType) Then Exit Sub
        tSymbol.sSymbol = sSymbol
        tSymbol.sCountry = sCountry
        tSymbol.sExchange = sExchange
        tSymbol.nSymbolType = nSymbolType
        ' The first entry of a symbol shows the bare symbol. A later one with another country,
        ' exchange or type shows as symbol (country exchange), for example ABC (C X).
        tSymbol.sDisplaySymbol = If(mcolSymbols.Exists(Function(t) t.sSymbol = sSymbol), String.Format("{0} ({1} {2})", sSymbol, sCountry, sExchange), sSymbol)
        mcolSymbols.Add(tSymbol)
    End Sub

    ''' <summary>Shows the symbol's summary (an empty one for Nothing), its trade plan's over the plan's chart data.</summary>
    Private Sub ShowSymbol(ByVal oSymbol As Object)
        Dim oPlan As ITradePlan = Nothing
        Dim oDP As CNSDPBase = Nothing
        ' With Nothing given, t keeps its default with an empty symbol, which ShowSummary shows as
        ' empty grids.
        Dim t As tSymbol

        If oSymbol IsNot Nothing Then
            Dim nPeriodicity As enuPeriodicity, nCompression As Short
            t = CType(oSymbol, tSymbol)
            ' The account's active plan for the symbol decides the periodicity and compression;
            ' without one, the current ones from moOTUtility are used.
            oPlan = moManager.ActiveTradePlan(Account, t.sSymbol, t.sCountry, t.sExchange, t.nSymbolType)
            If oPlan IsNot Nothing Then
                nPeriodicity = oPlan.Periodicity
                nCompression = oPlan.Compression
            Else
                moOTUtility.GetCurrentPC(nPeriodicity, nCompression)
            End If
            oDP = moDataManager.GetDP(t.sSymbol, t.sCountry, t.sExchange, t.nSymbolType, nPeriodicity, nCompression)
        End If
        ShowSummary(ctlTradeSummary, moClient, Account, t, oPlan, oDP, moOTUtility.IndicatorLib)
    End Sub

    ''' <summary>
    ''' Fills a trade summary with a symbol's orders and positions in an account at the broker (none
    ''' for an empty symbol), and the pending orders of the symbol's trade plan over its chart data.
    ''' </summary>
    Friend Shared Sub ShowSummary(ByVal ctlSummary As ctlTradeSummary, ByVal oClient As IBrokerClient, ByVal sAccount As String, ByVal tSymbol As tSymbol, _
                                  ByVal oPlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase)
        ' The lists start empty, so an empty symbol fills the summary with no orders and no
        ' positions.
        Dim colOpenOrders As New List(Of IOrder)
        Dim colExecutedOrders As New List(Of IOrder)
        Dim colClosedPositions As New List(Of IPosition)
        Dim oPositionManager As IPositionManager = Nothing

        If Not String.IsNullOrEmpty(tSymbol.sSymbol) Then
            With tSymbol
                colOpenOrders = oClient.OpenOrderCollection.OrdersByUnderlyer(sAccount, .sSymbol, .sCountry, .sExchange, .nSymbolType)
                colExecutedOrders = oClient.HistOrderCollection.ExecutedOrdersByUnderlyer(sAccount, .sSymbol, .sCountry, .sExchange, .nSymbolType, Date.MinValue)
                ' The open position is Nothing when there is none, and UpdatePosition below gets
                ' it as it is.
                oPositionManager = oClient.OpenPositionCollection.Position(sAccount, .sSymbol, .sCountry, .sExchange, .nSymbolType)
            End With
            ' Closed positions are the account's historical sub-positions whose underlyer matches
            ' all four symbol fields.
            colClosedPositions = oClient.HistPositionCollection.SubPositionsByAccount(sAccount).FindAll( _
                Function(p) p.UnderlyerSymbol = tSymbol.sSymbol AndAlso p.UnderlyerCountry = tSymbol.sCountry AndAlso p.UnderlyerExchange = tSymbol.sExchange AndAlso p.UnderlyerSymbolType = tSymbol.nSymbolType)
        End If

        Dim oIni As New VTUtility100.CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        ' The settings store is disposed even when Initialize throws.
        Try
            ctlSummary.Initialize(oClient.OrderSupport, oIndicatorLib, oDP, colOpenOrders, colExecutedOrders, colClosedPositions, oIni)
        Finally
            oIni.Dispose()
        End Try
        ctlSummary.UpdatePosition(oPositionManager)
        ' Pending orders come only from a plan, shown at its current step.
        If oPlan IsNot Nothing Then ctlSummary.UpdateTradePlan(oPlan, oPlan.CurrentStep, -1)
    End Sub

    Private Sub cmbSymbols_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSymbols.SelectedIndexChanged
        ' An index of -1, as after the list is cleared, is ignored.
        If cmbSymbols.SelectedIndex >= 0 Then ShowSymbol(mcolSymbols(cmbSymbols.SelectedIndex))
    End Sub

    Private Sub frmTradeSummary_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim oIni As New VTUtility100.CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        ' The saved place and size are restored when the window loads, and FormClosed saves them.
        oIni.RestoreFormPosition(Me, Me.Location, Me.Size)
        oIni.Dispose()
    End Sub

    ''' <summary>Keeps the window's place and the grids' layouts, and stops following the broker.</summary>
    Private Sub frmTradeSummary_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim oIni As New VTUtility100.CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        oIni.SaveFormPosition(Me)
        ' The summary gets the settings store before it is disposed.
        ctlTradeSummary.Terminate(oIni)
        oIni.Dispose()
        If moClient IsNot Nothing Then
            moClient.UnadviseOrderEvents(msOrderHandle)
            moClient.UnadvisePositionEvents(msPositionHandle)
            ' Clearing moClient makes any refresh still queued do nothing, since the queued call
            ' checks it.
            moClient = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A broker event refreshes the window once the broker and the trade plans have taken it (the
    ''' refresh waits for the window's message loop).
    ''' </summary>
    Private Sub RefreshLater()
        ' No refresh is queued while one is pending, before the handle exists (BeginInvoke needs
        ' it), or after disposal.
        If mbRefreshPending OrElse Not Me.IsHandleCreated OrElse Me.IsDisposed Then Exit Sub
        mbRefreshPending = True
        ' BeginInvoke runs the refresh later on the window's thread, after the broker's event call
        ' has returned.
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             ' The flag is cleared first, so events arriving
                                             ' during the refresh queue another one.
                                             mbRefreshPending = False
                                             If moClient IsNot Nothing Then RefreshSymbols()
                                         End Sub))
    End Sub

#Region "IOrderEventsNotify, IPositionEventsNotify"
    Private ReadOnly Property OrderEventsName() As String Implements IOrderEventsNotify.Name
        Get
            ' Both subscriptions go by the same name.
            Return "frmTradeSummary"
        End Get
    End Property

    Private ReadOnly Property PositionEventsName() As String Implements IPositionEventsNotify.Name
        Get
            Return "frmTradeSummary"
        End Get
    End Property

    Private Sub OrderChanged(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderSubmitted, IOrderEventsNotify.OrderAcknowledged, _
        IOrderEventsNotify.OrderExecuted, IOrderEventsNotify.OrderExecuting, IOrderEventsNotify.OrderReplacePlaced, IOrderEventsNotify.OrderReplaceRejected, _
        IOrderEventsNotify.OrderRemoved, IOrderEventsNotify.OrderHistoryAdded, IOrderEventsNotify.OrderHistoryRemoved
        ' Every listed order event is handled alike: the whole symbol list is rebuilt, so it does
        ' not matter which order changed.
        RefreshLater()
    End Sub

    Private Sub OrderSubmissionError(ByVal oOrder As IOrder, ByVal sError As String) Implements IOrderEventsNotify.OrderSubmissionError
        ' A submission error also queues a refresh; the error text is not shown here.
        RefreshLater()
    End Sub

    Private Sub PositionChanged(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionAdded, IPositionEventsNotify.PositionRemoved, _
        IPositionEventsNotify.PositionUpdated, IPositionEventsNotify.PositionUpdatedPL, IPositionEventsNotify.PositionHistoryAdded, _
        IPositionEventsNotify.PositionHistoryRemoved, IPositionEventsNotify.PositionHistoryUpdated
        ' Any listed position change queues the same refresh.
        RefreshLater()
    End Sub
#End Region

End Class
