Imports System.IO
Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>
''' The trade plan engine as the program's start joins it: the broker manager (VTBrokerageEngine100) with its paper
''' broker and trade plan manager, over the data manager, analysis manager and utility object.
''' </summary>
Public Class TradePlanEngineTests
    Inherits ProgramTest

    ''' <summary>
    ''' Builds one plan order that is good till cancelled and covers all of the plan's quantity (100
    ''' percent). Its stop price sits dOffset points from the reference that nDirection names.
    ''' BreakoutTemplate uses it twice: 1 point above the close for the entry, and 2 points below
    ''' the prior fill for the exit.
    ''' </summary>
    Private Shared Function Order(ByVal nAction As IOrder.enuOrderAction, ByVal nType As IOrder.enuOrderType, ByVal dOffset As Double, _
                                  ByVal nDirection As IOrder.enuOffsetDirection) As ITradePlanOrder
        Dim oOrder As ITradePlanOrder = New CTradePlanOrder
        oOrder.OrderAction = nAction
        oOrder.OrderType = nType
        oOrder.OrderTIF = IOrder.enuTimeInForce.enuGTC
        oOrder.QuantityPercent = 100
        oOrder.StopOffset = dOffset
        oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.enuOffsetUnitPoints
        oOrder.StopOffsetDirection = nDirection
        Return oOrder
    End Function

    ''' <summary>
    ''' Wraps one order in a step with a single order condition that has no virtual type. nNextStep
    ''' is the index of the step the plan goes to once the condition is met. The breakout entry step
    ''' passes 1, which leads to the exit step. The test that sets it to 5 shows that an index past
    ''' the last step is refused.
    ''' </summary>
    Private Shared Function Stage(ByVal oOrder As ITradePlanOrder, ByVal nNextStep As Integer) As ITradeStep
        Dim oStep As ITradeStep = New CTradeStep
        Dim oCondition As ITradeCondition = New CTradeCondition
        oCondition.ConditionType = ITradeCondition.enuConditionType.enuOrder
        oCondition.VirtualType = ITradeCondition.enuVirtualType.enuNone
        oCondition.NextStep = nNextStep
        oCondition.Orders().Add(oOrder)
        oStep.Conditions.Add(oCondition)
        Return oStep
    End Function

    ''' <summary>
    ''' A breakout template: buy on a stop a point above the close, then sell on a stop two points
    ''' below the fill (the short side mirrors it).
    ''' </summary>
    Private Function BreakoutTemplate() As ITradePlanTemplate
        Dim oTemplate As ITradePlanTemplate = New CTradePlanTemplate
        Dim oPlan As ITradePlan = New CTradePlan
        oPlan.Steps.Add(Stage(Order(IOrder.enuOrderAction.enuBuy, IOrder.enuOrderType.enuStopMarket, 1, IOrder.enuOffsetDirection.enuAboveClose), 1))
        oPlan.Steps.Add(Stage(Order(IOrder.enuOrderAction.enuSell, IOrder.enuOrderType.enuStopMarket, 2, IOrder.enuOffsetDirection.enuBelowPriorFill), 0))
        oPlan.LongSide = True
        ' IdentifyLegs runs on the long plan only after both steps are in place and before the
        ' plan goes into the template.
        oPlan.IdentifyLegs()
        oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.enuAll
        oTemplate.CopyLong = True
        oTemplate.LongPlan = oPlan
        ' With CopyLong set, the short side is a clone of the long plan. The template round-trip
        ' test expects its entry to read back as a sell short.
        oTemplate.ShortPlan = oPlan.Clone(Nothing, moCoreLib)
        oTemplate.TemplateName = "Breakout"
        Return oTemplate
    End Function

    ''' <summary>
    ''' Saves the Breakout template first, because CreateTradePlanAuto finds the template by name.
    ''' It then applies the template on the last daily bar, at that bar's close, to the test account
    ''' as a buy of 100. It returns what CreateTradePlanAuto reports, and a failed save ends the
    ''' test with the save's error text as the message.
    ''' </summary>
    Private Function StartBreakoutPlan(ByVal oManager As ITradePlanManager) As Boolean
        Dim sError As String = String.Empty
        Assert.True(oManager.SaveTemplate(BreakoutTemplate(), sError), sError)
        Dim oDP As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        ' NumRec - 1 is the last bar. With its close at 109, the entry stop lands at 109 + 1 =
        ' 110.
        Return oManager.CreateTradePlanAuto(oDP, oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), "Default", "Breakout", ACCOUNT, IOrder.enuOrderAction.enuBuy, 100, False, sError)
    End Function

    ''' <summary>
    ''' Writes a template with its own ToBinary into a byte array, so two templates can be compared
    ''' byte for byte instead of member by member. ToArray runs before the Using block disposes the
    ''' writer and the stream.
    ''' </summary>
    Private Shared Function Written(ByVal oTemplate As ITradePlanTemplate) As Byte()
        Using oStream As New MemoryStream, oWriter As New BinaryWriter(oStream)
            oTemplate.ToBinary(oWriter)
            Return oStream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Walks one breakout plan through its whole life. The entry stop waits at 110, and a tick at
    ''' 111 fills the buy. The plan's second step then places a sell stop at 111 - 2 = 109, and a
    ''' tick at 108.5 closes the position and ends the plan.
    ''' </summary>
    <Fact>
    Public Sub APlanEntersOnTheTickThatMeetsItsStopAndItsExitStopClosesThePosition()
        Dim oManager As ITradePlanManager = StartBrokerage()
        Assert.True(StartBreakoutPlan(oManager))
        ' The plan counts as active as soon as it is created, while its entry still only waits at
        ' the broker.
        Assert.True(oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
        ' the entry waits at the broker: a buy stop a point above the last close (109)
        Dim oEntry As IOrder = Broker.OpenOrderCollection.OrdersByUnderlyer(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock).Single
        ' 110 is the last close of 109 plus the 1 point offset above the close.
        Assert.Equal(110.0, oEntry.StopPrice)

        ' The data server is connected before any tick is appended. Every test here that feeds
        ' ticks does it in this order.
        VTProcess100.modMain.goDataServer.Connect()
        ' 109.5 stays under the 110 stop, so only the 111 tick can trigger the entry.
        AppendTicks("2024-01-12 15:00:00,109.5,100", "2024-01-12 15:01:00,111,100")
        Assert.True(WaitFor(Function() Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)))
        ' 100 is 100 percent of the 100 shares the plan was started with.
        Assert.Equal(100.0F, Broker.OpenPositionCollection.Position(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock).Position("IBM", enuSymbolType.enuSymbolTypeStock).AggregateQuantity)
        ' the plan's next step has placed its stop two points under the fill at 111
        Assert.True(WaitFor(Function() Broker.OpenOrderCollection.NumOrders = 1 AndAlso Broker.OpenOrderCollection.Orders(0).OrderAction = IOrder.enuOrderAction.enuSell))
        ' The exit stop of 109 confirms that the entry filled at 111 and that the stop was
        ' measured from that fill.
        Assert.Equal(109.0, Broker.OpenOrderCollection.Orders(0).StopPrice)
        ' Step 1 is the exit step. The entry condition's NextStep of 1 moved the plan there.
        Assert.Equal(1, oManager.ActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock).CurrentStep)

        ' 110 is still above the 109 stop. 108.5 is the first trade under it, so the sell fills
        ' there, and the plan ends with neither a position nor an open order left.
        AppendTicks("2024-01-12 15:02:00,110,100", "2024-01-12 15:03:00,108.5,100")
        Assert.True(WaitFor(Function() Not oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)))
        Assert.False(Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
        Assert.Equal(0, Broker.OpenOrderCollection.NumOrders)
        ' The last historic order is the exit. It executed at the tick price of 108.5, not at the
        ' stop level of 109.
        Assert.Equal(108.5, Broker.HistOrderCollection.Orders.Last.ExecutionPrice)
    End Sub

    ''' <summary>The stage where the entry has filled and the exit stop works at 109.</summary>
    Private Sub EnterBreakout(ByVal oManager As ITradePlanManager)
        ' Leaves the plan filled and waiting on its exit stop. The tests that call it build on
        ' exactly that state.
        Assert.True(StartBreakoutPlan(oManager))
        VTProcess100.modMain.goDataServer.Connect()
        ' A single tick at 111 crosses the 110 entry stop.
        AppendTicks("2024-01-12 15:01:00,111,100")
        ' The wait ends once a sell is the only open order. That shows the entry filled and the
        ' plan placed its exit stop.
        Assert.True(WaitFor(Function() Broker.OpenOrderCollection.NumOrders = 1 AndAlso Broker.OpenOrderCollection.Orders(0).OrderAction = IOrder.enuOrderAction.enuSell))
    End Sub

    ''' <summary>
    ''' After the entry fills, the broker manager starts again. The restored plan must still be on
    ''' step 1, with its entry marked filled at 111 and the broker still holding the exit stop at
    ''' 109. A later tick must then end the plan as usual.
    ''' </summary>
    <Fact>
    Public Sub ARunningPlanIsSavedAndTheNextStartRestoresItWithItsPositionAndRunsItOn()
        EnterBreakout(StartBrokerage())

        RestartBrokerage()
        Dim oManager As ITradePlanManager = moBrokerManager.TradePlanManager
        Dim oPlan As ITradePlan = oManager.ActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)
        Assert.NotNull(oPlan)
        Assert.Equal(1, oPlan.CurrentStep)
        Assert.True(oPlan.Steps(0).Conditions(0).Orders()(0).OrderFilled)
        ' The exit stop is derived from the restored fill price: 111 - 2 = 109.
        Assert.Equal(111.0, oPlan.Steps(0).Conditions(0).Orders()(0).ExecutedPrice)
        Assert.Equal(109.0, Broker.OpenOrderCollection.Orders.Single.StopPrice)

        ' 108.5 is under the 109 stop, so the restored plan's exit fills, and the plan ends with
        ' its position closed.
        AppendTicks("2024-01-12 15:03:00,108.5,100")
        Assert.True(WaitFor(Function() Not oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)))
        Assert.False(Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
    End Sub

    ''' <summary>
    ''' Moves the working exit stop through the manager and then closes the plan by hand. Both
    ''' actions must reach the broker.
    ''' </summary>
    <Fact>
    Public Sub AMovedStopGoesToTheBrokerAndClosingThePlanClosesItsPosition()
        Dim sError As String = String.Empty
        Dim oManager As ITradePlanManager = StartBrokerage()
        EnterBreakout(oManager)
        Dim oDP As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)

        ' The exit stop moves from 109 to 105, and the broker's only open order must carry the new
        ' stop price.
        Assert.True(oManager.ReplaceOrder(oDP, 1, 0, 0, 105, False, sError), sError)
        Assert.Equal(105.0, Broker.OpenOrderCollection.Orders.Single.StopPrice)

        ' Closing the plan must remove it, sell the 100 held and leave no open order, so the moved
        ' stop is gone as well.
        Assert.True(oManager.CloseTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, False, sError), sError)
        Assert.False(oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
        Assert.False(Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
        Assert.Equal(0, Broker.OpenOrderCollection.NumOrders)
    End Sub

    ''' <summary>
    ''' Two accounts each run the breakout plan on the same symbol. Unapplying the first account's
    ''' plan removes only that plan, and after a restart only the second account's plan comes back.
    ''' </summary>
    <Fact>
    Public Sub UnapplyingOneAccountsPlanLeavesTheOtherAccountsPlanOnTheSymbolForTheNextStart()
        Dim sError As String = String.Empty
        Dim oManager As ITradePlanManager = StartBrokerage()
        ' A second paper account lets two plans share one symbol, kept apart by account name.
        Assert.True(Broker.AddAccount("Second", Nothing, 100000, Nothing, 1, False, sError), sError)
        Assert.True(StartBreakoutPlan(oManager))
        Dim oDP As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        ' Uses the same template, bar and price as StartBreakoutPlan, but for the account
        ' "Second".
        Assert.True(oManager.CreateTradePlanAuto(oDP, oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), "Default", "Breakout", "Second", IOrder.enuOrderAction.enuBuy, 100, False, sError), sError)

        Assert.True(oManager.UnapplyTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, sError), sError)
        Assert.False(oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))

        ' the other account's plan (its entry still waits at the broker) is restored by the next start
        oManager = RestartBrokerage()
        ' The saved plans are keyed by account as well as by symbol. Second's plan returns, and
        ' the unapplied plan does not.
        Assert.NotNull(oManager.ActiveTradePlan("Second", "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
        Assert.Null(oManager.ActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
    End Sub

    ''' <summary>
    ''' Saving writes the template to Breakout.ott in the TradePlans folder under the application
    ''' path. After a restart the template must be listed beside the shipped Default template and
    ''' read back unchanged.
    ''' </summary>
    <Fact>
    Public Sub ATemplateIsWrittenToItsFileAndReadBackByTheNextStart()
        Dim sError As String = String.Empty
        Dim oTemplate As ITradePlanTemplate = BreakoutTemplate()
        Assert.True(StartBrokerage().SaveTemplate(oTemplate, sError), sError)
        Assert.True(File.Exists(Path.Combine(VTUtility100.modAppUtils.AppPath, "TradePlans", "Breakout.ott")))

        RestartBrokerage()
        Dim oManager As ITradePlanManager = moBrokerManager.TradePlanManager
        ' The names are sorted before the comparison, so the test does not depend on the order in
        ' which TemplateNames returns them.
        Assert.Equal({"Breakout", "Default"}, oManager.TemplateNames().OrderBy(Function(s) s).ToArray())
        ' the program's own template: a market entry, then a stop behind the fill
        Assert.Equal(2, oManager.TradePlanTemplate("Default").LongPlan.Steps.Count)
        ' Written is applied to both templates, so the template read back must serialize to
        ' exactly the bytes of the template that was saved.
        Dim oRead As ITradePlanTemplate = oManager.TradePlanTemplate("Breakout")
        ' what the file holds reads back to the same template: it writes the same bytes again
        Assert.Equal(Written(oTemplate), Written(oRead))
        ' Steps(1) is the exit step. Its direction below the prior fill and its 2 point offset
        ' must survive the file round trip.
        Dim oExit As ITradePlanOrder = oRead.LongPlan.Steps(1).Conditions(0).Orders()(0)
        Assert.Equal(IOrder.enuOffsetDirection.enuBelowPriorFill, oExit.StopOffsetDirection)
        Assert.Equal(2.0, oExit.StopOffset)
        ' the short side is the long one turned over
        Assert.Equal(IOrder.enuOrderAction.enuSellShort, oRead.ShortPlan.Steps(0).Conditions(0).Orders()(0).OrderAction)
    End Sub

    ''' <summary>
    ''' Moves the shipped Default.ott aside, so no template file exists at the start. The start must
    ''' still give a manager that lists no templates and has no active plan.
    ''' </summary>
    <Fact>
    Public Sub WithNoTemplateFileAtAllTheStartStillSetsUpTheTradePlanManager()
        Dim sDefault As String = Path.Combine(VTUtility100.modAppUtils.AppPath, "TradePlans", "Default.ott")
        File.Move(sDefault, sDefault & ".aside")
        Try
            Dim oManager As ITradePlanManager = StartBrokerage()
            ' With no file, not even Default is listed.
            Assert.Empty(oManager.TemplateNames())
            Assert.False(oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
        Finally
            ' The move back sits in Finally, so the file returns for later tests even when an
            ' assert above fails.
            File.Move(sDefault & ".aside", sDefault)
        End Try
    End Sub

    ''' <summary>
    ''' A NextStep of 5 points past the only two steps, indices 0 and 1. SaveTemplate still accepts
    ''' the template, but CreateTradePlanAuto refuses it with an error text, and nothing reaches the
    ''' broker.
    ''' </summary>
    <Fact>
    Public Sub APlanWhoseConditionLeadsToAMissingStepIsRefusedWithItsError()
        Dim sError As String = String.Empty
        Dim oManager As ITradePlanManager = StartBrokerage()
        Dim oTemplate As ITradePlanTemplate = BreakoutTemplate()
        oTemplate.LongPlan.Steps(0).Conditions(0).NextStep = 5
        ' The short side is cloned again from the altered long plan, so both sides carry the bad
        ' NextStep.
        oTemplate.ShortPlan = oTemplate.LongPlan.Clone(Nothing, moCoreLib)
        Assert.True(oManager.SaveTemplate(oTemplate, sError), sError)
        Dim oDP As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)

        ' Refusal shows as a False return, with the reason in sError.
        Assert.False(oManager.CreateTradePlanAuto(oDP, oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), "Default", "Breakout", ACCOUNT, IOrder.enuOrderAction.enuBuy, 100, False, sError))
        Assert.StartsWith("A step in your plan has an invalid Next Step value.", sError)
        Assert.False(oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
        ' The refused plan leaves neither an active plan nor an order at the broker.
        Assert.Equal(0, Broker.OpenOrderCollection.NumOrders)
    End Sub

    ''' <summary>
    ''' A trade is sent to the trade server for the paper broker and the test account before the
    ''' start, while the program runs no plan for it. StartBrokerage must remove that trade from the
    ''' server's shared Trades table, where it is found by its TradeID.
    ''' </summary>
    <Fact>
    Public Sub AtStartTheTradeServerForgetsTheTradesThatTheProgramNoLongerRuns()
        Dim oStale As New CSWLiveTradeServerAPI.CTransmitArgs With {.Add = True, .Broker = VTBrokerageEngine100.CBrokerManager.PAPER_BROKER, .AccountName = ACCOUNT, _
            .Symbol = "IBM", .Country = "US", .Exchange = "NYSE", .SymbolType = enuSymbolType.enuSymbolTypeStock}
        Assert.True(New CSWLiveTradeServerAPI().TransmitTrade(oStale))

        StartBrokerage()
        Assert.False(CSWLiveTradeServerAPI.Trades.ContainsKey(oStale.TradeID))
    End Sub

    ''' <summary>
    ''' Checks TestStop on a condition whose ConditionMet is already True, with no stop involved.
    ''' </summary>
    <Fact>
    Public Sub AConditionAlreadyMetWithNoStopKeepsItsFlagAndItsStopLevel()
        Dim oCondition As ITradeCondition = New CTradeCondition
        ' nExitRec of 5 and dLevel of 101.5 are the starting values. The other locals only receive
        ' what TestStop returns through them.
        Dim nExitRec As Integer = 5, dLevel As Double = 101.5, dNext As Double, bActive As Boolean, fThreshold As Single, nExitCode As Integer, bDirection As Boolean
        oCondition.ConditionMet = True
        ' For a condition already met, TestStop returns True and leaves dLevel at the 101.5 it
        ' came in with.
        Assert.True(oCondition.TestStop(Nothing, Nothing, True, 0, 100, Nothing, Nothing, Nothing, nExitRec, dLevel, dNext, bActive, fThreshold, nExitCode, bDirection))
        Assert.Equal(101.5, dLevel)
    End Sub

End Class
