Imports System.IO
Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>
''' The Trade Throttle and the Trade Basket as the program joins them: the broker manager (VTBrokerageEngine100) with
''' its paper broker and trade plan manager, the analysis manager's signals, the map's user interface
''' settings and the main window.
''' </summary>
Public Class ThrottleBasketTests
    Inherits ProgramTest

    Private ReadOnly moMain As New Form

    Public Sub New()
        ' On the same days as IBM: MSFT closes 200 … 209, AAPL 50 … 59.
        WriteBars("MSFT", 200)
        WriteBars("AAPL", 50)

        DravoNo.modMain.gdelCreatePlottable = Function(sProgId) CType(Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf("."c)), sProgId).Unwrap(), CPlottableBase)
        VTUtility100.modUtilityMain.goGlobals.goIni = New VTUtility100.CIni(Path.Combine(msFolder, "VelmeVik.otd"))
        VTUtility100.modUtilityMain.goGlobals.MainPeriodicity = enuPeriodicity.enuPeriodDaily
        VTUtility100.modUtilityMain.goGlobals.MainCompression = 1
        VTUtility100.modUtilityMain.goOTProcessCallback = New VTCore100.CProcessCallback
        VTCore100.modCore.goUserInterface = New VTCore100.CUserInterface
        VTUtility100.modUtilityMain.goMainWindow = New VTCore100.CWindowInfo(moMain)
        ' The user's answer to each message box: its title is read and the box closed.
        AnswerMessageBoxes(Function(oBox) oBox.Text)
    End Sub

    Public Overrides Sub Dispose()
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If oForm IsNot moMain Then oForm.Dispose()
        Next
        MyBase.Dispose()
        moMain.Dispose()
    End Sub

    ''' <summary>Today's logs of the throttle and the basket.</summary>
    Protected Overrides Function ProgramFiles() As IEnumerable(Of String)
        Return {LogFile("TradeThrottle"), LogFile("TradeBasket"), LogFile("ThrottleChoke")}
    End Function

    Private Shared Function LogFile(ByVal sLog As String) As String
        Return Path.Combine(VTUtility100.modAppUtils.AppPath, "Brokerage", "Logs", Now.ToString("MMddyy") & "_" & sLog & ".txt")
    End Function

    Private Shared Function Daily(ByVal sSymbol As String) As CNSDPBase
        Return VTProcess100.modMain.goDPMgr.GetDP(sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
    End Function

    Private Shared Function OpenForm(ByVal sText As String) As Form
        Dim oForm As Form = Nothing
        Assert.True(WaitFor(Function()
                                oForm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = sText)
                                Return oForm IsNot Nothing
                            End Function), sText & " is not open")
        Return oForm
    End Function

    Private Shared Function Find(Of T As Control)(ByVal oParent As Control, ByVal sName As String) As T
        Return CType(oParent.Controls.Find(sName, True).Single(), T)
    End Function

    Private Class CVotes
        Inherits CVoteLineBase
    End Class

    ''' <summary>The profile's strategy votes long on the symbol's last bar, and the analysis manager analyses it.</summary>
    Private Shared Sub SignalLong(ByVal sSymbol As String)
        Dim oDP As CNSDPBase = Daily(sSymbol)
        Dim oVotes As New CVotes
        oVotes.AddVote(oDP.NumRec - 1, 1)
        VTProcess100.modMain.goAnalyzeServer.GetReference(sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock, Nothing).AddVoteLine("Votes", enuPeriodicity.enuPeriodDaily, 1, oVotes)
        VTProcess100.modMain.goAnalyzeServer.Analyze(oDP, oDP.NumRec - 1)
    End Sub

    Private Function Position(ByVal sSymbol As String) As Single
        If Not Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock) Then Return 0
        Return Broker.OpenPositionCollection.Position(ACCOUNT, sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock).Position(sSymbol, enuSymbolType.enuSymbolTypeStock).AggregateQuantity
    End Function

    ''' <summary>The map's group popup, Trade Basket: the group's symbols in the basket window.</summary>
    Private Shared Sub TradeBasket(ByVal oManager As ITradePlanManager, ByVal sGroup As String, ByVal ParamArray asSymbols() As String)
        Dim asCountries() As String = asSymbols.Select(Function(s) "US").ToArray()
        Dim asExchanges() As String = asSymbols.Select(Function(s) "NYSE").ToArray()
        Dim anSymbolTypes() As enuSymbolType = asSymbols.Select(Function(s) enuSymbolType.enuSymbolTypeStock).ToArray()
        Dim asNames() As String = CType(asSymbols.Clone(), String())
        oManager.DisplayBasketUI(sGroup, asSymbols, asCountries, asExchanges, anSymbolTypes, asNames)
    End Sub

    <Fact>
    Public Sub ANewSignalIsEnteredByTheThrottleAtTheSizeOfItsAllocationAndLogged()
        Dim oManager As ITradePlanManager = StartBrokerage()
        SignalLong("IBM")
        oManager.ShowTradeThrottle()
        Dim oThrottle As Form = OpenForm("Trade Throttle")
        ' the meters and counts show the new long signal
        Assert.True(WaitFor(Function() Find(Of Label)(oThrottle, "lblNew").Text = "New (1/1)"))

        ' longs only (1:0), 5% of the buying power a trade (the default); ENTER Trades lists the trade
        Find(Of TrackBar)(oThrottle, "trkLSRatio").Value = 6
        Find(Of Button)(oThrottle, "cmdTrade").PerformClick()
        Dim oOrders As ctlThrottleOrders = oThrottle.Controls.OfType(Of ctlThrottleOrders).Single()
        Assert.True(oOrders.Visible)
        ' 5% of 100,000 at the last close of 109: 45 shares
        Dim oRow As DataGridViewRow = Find(Of DataGridView)(oOrders, "grdTrades").Rows.Cast(Of DataGridViewRow).Single()
        Assert.Equal("IBM", oRow.Cells("Symbol").Value)
        Assert.Equal(45, CInt(oRow.Cells("Quantity").Value))

        Find(Of Button)(oOrders, "cmdSubmit").PerformClick()
        ' the default template's market entry is filled by the paper broker: 45 shares, and its plan runs
        Assert.Equal(45.0F, Position("IBM"))
        Assert.True(oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock))
        Assert.True(oManager.ThrottleTrades.Values.Single().bLong)
        Assert.Contains("IBM, NYSE: Trade Plan (Default) submitted via Trade Throttle; Action: Buy, Quantity: 45, Last: 109.", File.ReadAllText(LogFile("TradeThrottle")))
        ' Choke: only crypto and future CFDs get a choke stop, so the stock keeps its own
        Find(Of Button)(oThrottle, "cmdChoke").PerformClick()
        Assert.Contains("IBM, NYSE: Failed to update choke stop. Symbol type is not supported.", File.ReadAllText(LogFile("ThrottleChoke")))
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub AShortThrottleTradeWithNoChokeStopStaysOpenOnTheNextTick()
        Dim sError As String = String.Empty
        Dim oManager As ITradePlanManager = StartBrokerage()
        Dim oDP As CNSDPBase = Daily("IBM")
        Dim oOrder As New CTypePlaceOrderDetails With {.sAccountName = ACCOUNT, .nOrderAction = IOrder.enuOrderAction.enuSellShort, .nOrderType = IOrder.enuOrderType.enuMarket, .nOrderTIF = IOrder.enuTimeInForce.enuGTC, .fQuantity = 10}
        Assert.True(oManager.CreateTradePlanFromChart(oDP, oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), "Default", oOrder, sError), sError)
        Assert.Equal(-10.0F, Position("IBM"))
        ' the short position is a throttle trade's, found by its grouping; a stock gets no choke stop
        Broker.OpenPositionCollection.Position(ACCOUNT, "IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock).Grouping = "THROTTLE:T1"
        CType(oManager, CTradePlanManager).SetGroupings(Broker.Broker, Broker.OpenPositionCollection)
        Assert.False(oManager.ThrottleTrades.Values.Single().bLong)
        oManager.ShowTradeThrottle()
        OpenForm("Trade Throttle")

        ' a tick at 109.5 (the choke check runs on it) is no choke violation
        VTProcess100.modMain.goDataServer.Connect()
        AppendTicks("2024-01-12 15:00:00,109.5,100")
        Assert.True(WaitFor(Function() File.Exists(LogFile("ThrottleChoke")) AndAlso File.ReadAllText(LogFile("ThrottleChoke")).Contains("IBM, NYSE: Failed to update choke stop.")))
        Assert.Equal(-10.0F, Position("IBM"))
        Assert.Equal(1, oManager.ThrottleTrades.Count)
    End Sub

    <Fact>
    Public Sub ABasketByDollarsPerSymbolSubmitsAnOrderForEachSymbolOfTheSharesTheAmountBuys()
        Dim oManager As ITradePlanManager = StartBrokerage()
        TradeBasket(oManager, "Tech", "IBM", "MSFT", "AAPL")
        Dim oBasket As Form = OpenForm("Trade Basket - Tech")
        Find(Of RadioButton)(oBasket, "optLong").Checked = True
        ' a word typed into the percent of the basket, left there when another method is chosen
        Find(Of RadioButton)(oBasket, "optPercentPerBasket").Checked = True
        Find(Of TextBox)(oBasket, "txtPercentPerBasket").Text = "ten"
        Find(Of RadioButton)(oBasket, "optDollarPerSymbol").Checked = True
        Find(Of TextBox)(oBasket, "txtDollarPerSymbol").Text = "5000"
        ' in lots of 10 (the default): 5000 buys 40 IBM at 109, 20 MSFT at 209, 80 AAPL at 59
        Dim oGrid As DataGridView = Find(Of DataGridView)(oBasket, "grdTrades")
        Assert.True(WaitFor(Function() oGrid.Rows.Cast(Of DataGridViewRow).Sum(Function(r) CInt(r.Cells("Quantity").Value)) = 140))

        Find(Of Button)(oBasket, "cmdSubmit").PerformClick()
        Assert.Equal(40.0F, Position("IBM"))
        Assert.Equal(20.0F, Position("MSFT"))
        Assert.Equal(80.0F, Position("AAPL"))
        Assert.Equal(3, Broker.HistOrderCollection.Orders.Count)
        Assert.False(oBasket.Visible)
        Assert.Contains("MSFT, NYSE Traded Basket Symbol; Group: Tech, Quantity: 20 Price: $209", File.ReadAllText(LogFile("TradeBasket")))
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub ABasketWithNoSymbolToSelectSubmitsNothingAndSaysSo()
        Dim sError As String = String.Empty
        Dim oManager As ITradePlanManager = StartBrokerage()
        Dim oDP As CNSDPBase = Daily("IBM")
        Assert.True(oManager.CreateTradePlanAuto(oDP, oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), "Default", "Default", ACCOUNT, IOrder.enuOrderAction.enuBuy, 10, False, sError), sError)
        Assert.Equal(10.0F, Position("IBM"))

        ' the basket's one symbol is in trade already: it starts unselected, and nothing is left to trade
        TradeBasket(oManager, "Held", "IBM")
        Assert.True(WaitFor(Function() mcolMessages.Count = 1))
        Assert.Equal("Trade Basket Failure", mcolMessages(0))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Text = "Trade Basket - Held")
        Assert.Equal(1, Broker.HistOrderCollection.Orders.Count)
        Assert.Equal(10.0F, Position("IBM"))
    End Sub

End Class
