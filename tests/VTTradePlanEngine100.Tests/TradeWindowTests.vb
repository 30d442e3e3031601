Imports System.Reflection
Imports System.Threading
Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>
''' The trade plan engine's windows as the program reaches them: the Quick Trade window, the
''' positions window and the engine's dialogs, over the broker manager (VTBrokerageEngine100) with its paper broker.
''' </summary>
Public Class TradeWindowTests
    Inherits ProgramTest

    ''' <summary>
    ''' The plan manager from this class's own start. Every test uses it, and the positions tests
    ''' cast it to CTradePlanManager to reach ShowPositions.
    ''' </summary>
    Private ReadOnly moManager As ITradePlanManager

    ''' <summary>
    ''' Real mode is set before StartBrokerage runs, so the start sees it. MessageText is registered
    ''' through AnswerMessageBoxes before any window opens, and tests then check mcolMessages for
    ''' what was shown.
    ''' </summary>
    Public Sub New()
        ' The program runs in real-time mode (the start sets it).
        VTUtility100.modUtilityMain.goGlobals.Mode = enuMode.REAL_MODE
        moManager = StartBrokerage()
        AnswerMessageBoxes(AddressOf MessageText)
    End Sub

    ''' <summary>
    ''' The base cleanup runs first, then each form still open is disposed. The open forms are
    ''' copied with ToList because disposing a form removes it from Application.OpenForms, and
    ''' changing that collection while enumerating it would throw.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            oForm.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Returns the one visible form of type T, or Nothing when none shows. SingleOrDefault throws
    ''' if two such forms are visible, so a test cannot pick the wrong window without failing.
    ''' </summary>
    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().SingleOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>
    ''' Searches the whole control tree under oParent, because the True argument includes children.
    ''' Single throws when the name matches no control or several controls, and CType throws when
    ''' the match is not a T.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal oParent As Control, ByVal sName As String) As T
        Return CType(oParent.Controls.Find(sName, True).Single(), T)
    End Function

    ''' <summary>Types into a text box and presses a key there, as the user does.</summary>
    Private Shared Sub TypeInto(ByVal oBox As TextBox, ByVal sText As String, Optional ByVal nKey As Keys = Keys.None)
        ' Setting Text fires TextChanged as typing would.
        oBox.Text = sText
        If nKey <> Keys.None Then
            ' KeyDown can't be raised from outside a control, so the protected OnKeyDown is
            ' invoked through reflection. This gives the box the same handler call a real key
            ' press gives.
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oBox, {New KeyEventArgs(nKey)})
        End If
    End Sub

    ''' <summary>Clicks the named button of the modal dialog of type T once it shows; the timer stops when it has.</summary>
    Private Shared Function AnswerDialog(Of T As Form)(ByVal sButton As String) As System.Windows.Forms.Timer
        ' A modal dialog blocks its caller in ShowDialog, so the answer has to come from a timer
        ' that runs on the dialog's own message loop. The timer polls every 50 ms and stays
        ' running until a visible T exists. A caller can read Enabled afterwards: False means the
        ' dialog showed and was answered.
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDialog As T = OpenForm(Of T)()
                                    ' Until the dialog appears, each tick does nothing.
                                    If oDialog Is Nothing Then Exit Sub
                                    ' The timer stops before the click, so a following tick cannot
                                    ' click again while the dialog is closing.
                                    oTimer.Stop()
                                    Find(Of Button)(oDialog, sButton).PerformClick()
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    ''' <summary>View &gt; Quick Trade, then a symbol typed in its order control with Enter.</summary>
    Private Function QuickTradeFor(ByVal sSymbol As String) As frmTradeQuick
        ' Opens Quick Trade with no starting symbol, then types the symbol into txtOrderSymbol and
        ' presses Enter there, as the user does.
        moManager.ShowQuickTrade(Nothing)
        Dim oForm As frmTradeQuick = OpenForm(Of frmTradeQuick)()
        TypeInto(Find(Of TextBox)(oForm, "txtOrderSymbol"), sSymbol, Keys.Enter)
        Return oForm
    End Function

    ''' <summary>
    ''' Buys 100 at market through Quick Trade. Both the confirm dialog and the data-not-current
    ''' warning must show and be answered, and no message may appear. The broker must hold 100 with
    ''' a single historic buy, and the window's own positions list must show one position.
    ''' </summary>
    <Fact>
    Public Sub QuickTradeSubmitsTheOrderToTheBrokerAndItsPositionShows()
        Dim oForm As frmTradeQuick = QuickTradeFor("IBM")
        Assert.Equal(ACCOUNT, Find(Of ComboBox)(oForm, "cmbAccounts").Text)
        Find(Of RadioButton)(oForm, "optOrderBuy").Checked = True
        TypeInto(Find(Of TextBox)(oForm, "txtOrderQuantity"), "100")
        Find(Of CheckBox)(oForm, "chkKeepOnDesktop").Checked = True

        ' the test's data end in January 2024: the user goes ahead on it
        Dim oConfirm As System.Windows.Forms.Timer = AnswerDialog(Of frmTradeConfirm)("cmdSubmit")
        Dim oDataWarning As System.Windows.Forms.Timer = AnswerDialog(Of frmDataNotCurrent)("cmdSubmit")
        Find(Of Button)(oForm, "cmdSubmit").PerformClick()

        ' Enabled is False on both timers only if each dialog appeared and was clicked. A dialog
        ' that never showed leaves its timer running and fails here.
        Assert.False(oConfirm.Enabled OrElse oDataWarning.Enabled)
        Assert.Empty(mcolMessages)
        ' The position is looked up with an empty exchange, the same exchange EnterDefaultPlan's
        ' GetDP uses in this class.
        Assert.True(WaitFor(Function() Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock)))
        Assert.Equal(100.0F, Broker.OpenPositionCollection.Position(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock).Position("IBM", enuSymbolType.enuSymbolTypeStock).AggregateQuantity)
        Assert.Equal(IOrder.enuOrderAction.enuBuy, Broker.HistOrderCollection.Orders.Single.OrderAction)
        ' the window's positions list shows the new position
        Dim oPositions As ctlTradePositions = Find(Of ctlTradePositions)(oForm, "ctlTradePositions")
        ' The window's positions list fills after the broker fills the order, so the test waits
        ' instead of reading it at once.
        Assert.True(WaitFor(Function() oPositions.NumPositions = 1))
    End Sub

    ''' <summary>
    ''' An empty quantity stops Submit. The single message names step 1, condition 1.
    ''' </summary>
    <Fact>
    Public Sub QuickTradeRefusesAnOrderWithoutQuantity()
        Dim oForm As frmTradeQuick = QuickTradeFor("IBM")
        TypeInto(Find(Of TextBox)(oForm, "txtOrderQuantity"), "")

        Find(Of Button)(oForm, "cmdSubmit").PerformClick()

        Assert.True(WaitFor(Function() mcolMessages.Count > 0))
        Assert.Equal("Step 1, condition 1: the order has no quantity.", mcolMessages.Single)
        ' Open and historic counts summing to zero means no order was placed and none was filled.
        Assert.Equal(0, Broker.OpenOrderCollection.NumOrders + Broker.HistOrderCollection.NumOrders)
    End Sub

    ''' <summary>The shipped Default plan on IBM, entered at the market: a long position with its stop at the broker.</summary>
    Private Sub EnterDefaultPlan()
        ' Applies the shipped Default template, a market entry followed by a stop behind the fill.
        ' It runs on the last daily bar at that bar's close, for 100 bought on the test account.
        Dim sError As String = String.Empty
        Dim oDP As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        Assert.True(moManager.CreateTradePlanAuto(oDP, oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), "Default", "Default", ACCOUNT, IOrder.enuOrderAction.enuBuy, 100, False, sError), sError)
        ' The wait returns once the market entry has filled at the broker.
        Assert.True(WaitFor(Function() HasPosition()))
    End Sub

    Private Function HasPosition() As Boolean
        Return Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock)
    End Function

    ''' <summary>
    ''' After the Default plan enters, the positions window must list one executed Buy and one open
    ''' position of 100. A tick at 110.5 must move the open profit to (110.5 - 109) × 100 = 150, and
    ''' the plan's sell stop must show as the one open order.
    ''' </summary>
    <Fact>
    Public Sub PositionsListTheFilledOrderAndTheOpenPosition()
        EnterDefaultPlan()

        CType(moManager, CTradePlanManager).ShowPositions()

        Dim oForm As frmTradeSummary = OpenForm(Of frmTradeSummary)()
        Assert.Equal("IBM", Find(Of ComboBox)(oForm, "cmbSymbols").Text)
        Dim tdbExecuted As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Find(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(oForm, "tdbSummaryExecutedOrders")
        Assert.Equal(1, tdbExecuted.RowCount)
        Assert.Equal("Buy", tdbExecuted.Rows(0).Cells("OrderAction").FormattedValue)
        Dim tdbPositions As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Find(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(oForm, "tdbSummaryOpenPositions")
        Assert.Equal(1, tdbPositions.RowCount)
        Assert.Equal(100.0F, CSng(tdbPositions(0, "Quantity")))
        ' a trade moves its open profit: 100 bought at 109, last 110.5
        VTProcess100.modMain.goDataServer.Connect()
        AppendTicks("2024-01-12 15:00:00,110.5,100")
        ' The grid updates from the tick some time after it arrives, so the test waits for the
        ' value.
        Assert.True(WaitFor(Function() CDbl(tdbPositions(0, "CurrentPL")) = 150))
        ' the plan's stop behind the fill works at the broker
        Dim tdbOpen As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Find(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(oForm, "tdbSummaryOpenOrders")
        Assert.Equal(1, tdbOpen.RowCount)
        Assert.Equal("Sell", tdbOpen.Rows(0).Cells("OrderAction").FormattedValue)
    End Sub

    ''' <summary>
    ''' Buys with a limit at 105, which fills on a tick at 104.5. Then it sells with a limit at 110,
    ''' which fills on a tick at 111 on a later day. The closed positions grid must hold one row
    ''' whose exit date and time are those of the closing tick.
    ''' </summary>
    <Fact>
    Public Sub AClosedPositionIsListedWithTheDateItWasClosed()
        VTProcess100.modMain.goDataServer.Connect()
        ' The data server is connected before either order, so both fills come from the appended
        ' ticks.
        QuickOrder("IBM", True, "100", "Limit", "txtOrderLimitPrice", "105")
        AppendTicks("2024-01-12 15:00:00,104.5,100")
        Assert.True(WaitFor(Function() HasPosition()))
        QuickOrder("IBM", False, "100", "Limit", "txtOrderLimitPrice", "110")
        AppendTicks("2024-01-15 15:00:00,111,100")
        Assert.True(WaitFor(Function() Not HasPosition()))

        CType(moManager, CTradePlanManager).ShowPositions()

        Dim oForm As frmTradeSummary = OpenForm(Of frmTradeSummary)()
        Dim tdbClosed As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Find(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(oForm, "tdbSummaryClosedPositions")
        Assert.Equal(1, tdbClosed.RowCount)
        Assert.Equal(#1/15/2024 3:00:00 PM#, CDate(tdbClosed(0, "ExitDate")))
    End Sub

    ''' <summary>
    ''' Closing with the confirm flag True shows frmTradeClose. Cancel must leave both the plan and
    ''' the position. Submit must sell the position and leave no open order. CloseTradePlan returns
    ''' True in both cases, so the outcome is read from the broker.
    ''' </summary>
    <Fact>
    Public Sub TheCloseDialogsAnswerDecidesWhetherThePlanClosesItsPosition()
        Dim sError As String = String.Empty
        EnterDefaultPlan()

        ' The answer is armed before the call, because the dialog shows inside CloseTradePlan.
        AnswerDialog(Of frmTradeClose)("cmdCancel")
        Assert.True(moManager.CloseTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock, True, sError), sError)
        Assert.True(HasPosition())
        Assert.True(moManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock))

        AnswerDialog(Of frmTradeClose)("cmdSubmit")
        Assert.True(moManager.CloseTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock, True, sError), sError)
        ' The sale fills at the broker after the dialog closes, so the test waits for the position
        ' to go.
        Assert.True(WaitFor(Function() Not HasPosition()))
        Assert.Equal(0, Broker.OpenOrderCollection.NumOrders)
    End Sub

    ''' <summary>
    ''' The first item of Quick Trade's View menu opens the Trade Manager. Its trade panel must show
    ''' the symbol and, under step 1, the next step's conditions. Submit must then fill the plan's
    ''' entry and hide the window.
    ''' </summary>
    <Fact>
    Public Sub TheTradeManagerFromQuickTradeSubmitsThePlanOfItsTradePanel()
        Dim oQuick As frmTradeQuick = QuickTradeFor("IBM")
        ' MenuItems(0) is the first entry under View, so the test depends on that item's position
        ' in the menu.
        oQuick.Menu.MenuItems("mnuView").MenuItems(0).PerformClick()

        Dim oForm As frmTradeManager = OpenForm(Of frmTradeManager)()
        Dim ctlTrade As ctlTrade = Find(Of ctlTrade)(oForm, "ctlTrade")
        Assert.True(ctlTrade.Visible)
        Assert.Equal("IBM - IBM", Find(Of Label)(ctlTrade, "lblSymbol").Text)
        ' the panel under the current step's conditions shows the next step's
        Assert.Equal(1, ctlTrade.ctlNextConditions.Step)
        Assert.NotEmpty(ctlTrade.ctlNextConditions.tlpConditions.Controls)
        TypeInto(Find(Of TextBox)(ctlTrade, "txtOrderQuantity"), "100")
        ' Only the data warning is armed. A confirm dialog left unanswered here would block the
        ' click, so the test expects none from this panel.
        AnswerDialog(Of frmDataNotCurrent)("cmdSubmit")
        Find(Of Button)(ctlTrade, "cmdSubmit").PerformClick()

        Assert.Empty(mcolMessages)
        Assert.True(WaitFor(Function() HasPosition()))
        Assert.False(oForm.Visible)
    End Sub

    ''' <summary>
    ''' While the Default plan runs, a Quick Trade sell of 100 on its symbol is added to that plan.
    ''' It closes the long position without any message.
    ''' </summary>
    <Fact>
    Public Sub QuickTradeOnASymbolWithARunningPlanAddsItsOrderToThePlan()
        EnterDefaultPlan()

        Dim oForm As frmTradeQuick = QuickTradeFor("IBM")
        ' The label shows the symbol in the same form the Trade Manager panel uses.
        Assert.Equal("IBM - IBM", Find(Of Label)(oForm, "lblSymbol").Text)
        Find(Of RadioButton)(oForm, "optOrderSell").Checked = True
        TypeInto(Find(Of TextBox)(oForm, "txtOrderQuantity"), "100")
        AnswerDialog(Of frmTradeConfirm)("cmdSubmit")
        AnswerDialog(Of frmDataNotCurrent)("cmdSubmit")
        Find(Of Button)(oForm, "cmdSubmit").PerformClick()

        Assert.True(WaitFor(Function() Not HasPosition()))
        Assert.Empty(mcolMessages)
    End Sub

    ''' <summary>Quick Trade on the symbol: the side, the quantity, and an order type with the price typed in its box; Submit, going ahead on the test's old data.</summary>
    Private Sub QuickOrder(ByVal sSymbol As String, ByVal bBuy As Boolean, ByVal sQuantity As String, Optional ByVal sType As String = "Market", Optional ByVal sPriceBox As String = Nothing, Optional ByVal sPrice As String = Nothing)
        ' Both dialog answers are armed before Submit.
        Dim oForm As frmTradeQuick = QuickTradeFor(sSymbol)
        Find(Of RadioButton)(oForm, If(bBuy, "optOrderBuy", "optOrderSell")).Checked = True
        TypeInto(Find(Of TextBox)(oForm, "txtOrderQuantity"), sQuantity)
        ' SelectedItem is matched against the combo's items, so sType must equal one of the order
        ' type texts.
        Find(Of ComboBox)(oForm, "cmbOrderTypes").SelectedItem = sType
        ' A price box is typed into only when its name is given; the default market order needs
        ' none.
        If sPriceBox IsNot Nothing Then TypeInto(Find(Of TextBox)(oForm, sPriceBox), sPrice)
        AnswerDialog(Of frmTradeConfirm)("cmdSubmit")
        AnswerDialog(Of frmDataNotCurrent)("cmdSubmit")
        Find(Of Button)(oForm, "cmdSubmit").PerformClick()
    End Sub

    ''' <summary>
    ''' Places a buy limit at 105 on the test symbol and a buy stop at 215 on a second symbol, and
    ''' neither may fill at once. A tick at 106 stays above the limit. The tick at 104.5 crosses it,
    ''' and the fill is at 104.5.
    ''' </summary>
    <Fact>
    Public Sub QuickTradePlacesALimitOrStopOrderAtThePriceTypedAndItFillsOnlyWhenATradeCrossesIt()
        ' WriteBars gives the second symbol its own data before Quick Trade loads it.
        WriteBars("MSFT", 200)
        QuickOrder("IBM", True, "100", "Limit", "txtOrderLimitPrice", "105")
        QuickOrder("MSFT", True, "100", "Stop", "txtOrderStopPrice", "215")

        Assert.Empty(mcolMessages)
        Assert.Equal(105.0, Broker.OpenOrderCollection.Orders.Single(Function(o) o.Symbol = "IBM").LimitPrice)
        Assert.Equal(215.0, Broker.OpenOrderCollection.Orders.Single(Function(o) o.Symbol = "MSFT").StopPrice)
        Assert.False(HasPosition())
        VTProcess100.modMain.goDataServer.Connect()
        AppendTicks("2024-01-12 15:00:00,106,100", "2024-01-12 15:01:00,104.5,100")
        Assert.True(WaitFor(Function() HasPosition()))
        ' Only one historic order exists, because no tick was written for the second symbol, so
        ' its stop is still open.
        Assert.Equal(104.5, Broker.HistOrderCollection.Orders.Single.ExecutionPrice)
    End Sub

    ''' <summary>
    ''' Three market orders: buy 50, buy 10, sell 50. Each is filled for the quantity typed, not
    ''' adjusted to the position held, which leaves 50 + 10 - 50 = 10.
    ''' </summary>
    <Fact>
    Public Sub AQuickTradeOrderOnASymbolAlreadyHeldIsForTheQuantityTyped()
        QuickOrder("IBM", True, "50")
        Assert.True(WaitFor(Function() HasPosition()))

        QuickOrder("IBM", True, "10")
        ' The position already exists after the first order, so the wait counts historic orders
        ' instead.
        Assert.True(WaitFor(Function() Broker.HistOrderCollection.NumOrders = 2))
        QuickOrder("IBM", False, "50")
        Assert.True(WaitFor(Function() Broker.HistOrderCollection.NumOrders = 3))

        Assert.Equal({50.0F, 10.0F, 50.0F}, Broker.HistOrderCollection.Orders.Select(Function(o) o.Quantity).ToArray())
        Assert.Equal(10.0F, Broker.OpenPositionCollection.Position(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock).Position("IBM", enuSymbolType.enuSymbolTypeStock).AggregateQuantity)
        Assert.Empty(mcolMessages)
    End Sub

    ''' <summary>
    ''' Builds the quick order control directly, without a window, for a plan that buys calls on 500
    ''' shares. When no contract is found, the symbol box reads "UKN OPT", and the 500 shares show
    ''' as a quantity of 5.
    ''' </summary>
    <Fact>
    Public Sub AnOptionOrderWhoseContractIsNotFoundShowsInTheQuickOrderInContracts()
        ' A plan that buys calls for 500 shares of IBM, whose option chain is not to be had.
        Dim oDP As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        Dim oSymbol As INSSymbol = Nothing
        ' GetSymbolInfo fills oSymbol, which SetOrder takes together with the plan and the data.
        Assert.True(moCoreLib.GetSymbolInfo("IBM", "US", oSymbol))
        Dim oPlan As ITradePlan = BuyOption(True)
        oPlan.InitialQuantity = 500

        ' The Using block disposes the control even when an assert inside it fails.
        Using ctl As New ctlOrderQuick
            ctl.Initialize(moCoreLib, Broker.OrderSupport, "IBM", enuSymbolType.enuSymbolTypeStock, True)
            ctl.SetOrder(oPlan, oSymbol, oDP, 0, 0, 0, 0)
            Assert.Equal("UKN OPT", ctl.txtOrderSymbol.Text)
            Assert.Equal("5", ctl.txtOrderQuantity.Text)
        End Using
        Assert.Empty(mcolMessages)
    End Sub

End Class
