Imports System.IO
Imports System.Reflection
Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>
''' The option finder and the option tools as the program joins them: the broker manager (VTBrokerageEngine100) with
''' its paper broker and trade plan manager, over the data manager and the option data (MivoLor) that the
''' vendor stand-in makes from the feed's bars. The option data starts behind its entitlement
''' (goGlobals.EntitledForOptions); the licence broker refuses every licence.
''' </summary>
Public Class OptionFinderTests
    Inherits ProgramTest

    Private ReadOnly moManager As ITradePlanManager
    Private ReadOnly moDP As CNSDPBase

    Public Sub New()
        ' The program runs in real-time mode, entitled to the option data.
        VTUtility100.modUtilityMain.goGlobals.Mode = enuMode.REAL_MODE
        VTUtility100.modUtilityMain.goGlobals.EntitledForOptions = True
        Directory.CreateDirectory(Path.Combine(VTUtility100.modAppUtils.AppPath, "PROFILES"))
        ' IBM in place of the start's ten days: sixty weekdays up to today around 100, swinging for a volatility (the vendor's chain lists expirations from today on).
        Dim colDays As New List(Of Date)
        Dim dDay As Date = Today
        While colDays.Count < 60
            If dDay.DayOfWeek <> DayOfWeek.Saturday AndAlso dDay.DayOfWeek <> DayOfWeek.Sunday Then colDays.Insert(0, dDay)
            dDay = dDay.AddDays(-1)
        End While
        Dim colLines As New List(Of String) From {"Date,Time,Open,High,Low,Close,Volume"}
        For i As Integer = 0 To colDays.Count - 1
            Dim fClose As Single = CSng(Math.Round(100 + 3 * Math.Sin(i / 2.0) + i * 0.05, 2))
            colLines.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "{0:yyyy-MM-dd},,{1},{2},{3},{1},1000000", colDays(i), fClose, fClose + 1, fClose - 1))
        Next
        File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), colLines)

        ' The data library as the start makes it: the vendor over the feed's files, the option data.
        VTUtility100.modUtilityMain.goOmniDataDownload = New OmniDataDownload.COmniDataDownload(msFolder)
        Call New MivoLor.CBatchDownload().Initialize(Path.Combine(msFolder, "Database"), "", "", False)
        MivoLor.modNSDataMain.goSecurity = modTradePlanEngine.goSecurity
        VTUtility100.modUtilityMain.goOptionsDataTracing = New VTUtility100.CTracing("OptionsData")
        VTUtility100.modUtilityMain.goOptionsDataManager = New MivoLor.COptionsDataManager
        moManager = StartBrokerage()

        moDP = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        Assert.True(VTUtility100.modUtilityMain.goOptionsDataManager.UpdateOptionable("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, True, True, True))
        AnswerMessageBoxes(AddressOf MessageText)
    End Sub

    Public Overrides Sub Dispose()
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            oForm.Dispose()
        Next
        MyBase.Dispose()
    End Sub

    ''' <summary>The option templates the tests add.</summary>
    Protected Overrides Function ProgramFiles() As IEnumerable(Of String)
        Return {"Long Call", "Long Put"}.Select(Function(sName) Path.Combine(VTUtility100.modAppUtils.AppPath, "TradePlans", sName & ".ott"))
    End Function

    ''' <summary>An option template whose long plan buys one option (at the money, the nearest expiration) and whose short plan buys the other kind.</summary>
    Private Function OptionTemplate(ByVal sName As String, ByVal bCall As Boolean) As ITradePlanTemplate
        Dim oTemplate As ITradePlanTemplate = New CTradePlanTemplate
        oTemplate.LongPlan = BuyOption(bCall)
        oTemplate.ShortPlan = BuyOption(Not bCall)
        oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.enuOption
        oTemplate.TemplateName = sName
        Return oTemplate
    End Function

    ''' <summary>
    ''' The Option Finder for the symbol, as the Trade Manager's Option Finder tab holds it (the tab
    ''' is the options module's, which the licence refuses: the test starts behind that check).
    ''' </summary>
    Private Function OpenFinder(Optional ByVal oGraph As IOTGraph = Nothing) As ctlOptionFinder
        Dim oForm As New Form With {.ClientSize = New Drawing.Size(700, 740)}
        Dim oFinder As New ctlOptionFinder With {.Dock = DockStyle.Fill}
        oForm.Controls.Add(oFinder)
        oFinder.Initialize(moManager, moCoreLib, moDP, oGraph, "", 100, CTradePlanUtils.CreateEmptyPlan("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1), _
                           moBrokerManager.DefaultBroker.OrderSupport)
        oForm.Show()
        Return oFinder
    End Function

    <Fact>
    Public Sub TheFinderRanksTheOptionStrategiesOnTheChainBestFirstAndTradesTheChosenOne()
        Dim sError As String = String.Empty
        Dim oTraded As ITradePlan = Nothing
        Assert.True(moManager.SaveTemplate(OptionTemplate("Long Call", True), sError), sError)
        Assert.True(moManager.SaveTemplate(OptionTemplate("Long Put", False), sError), sError)
        Dim oFinder As ctlOptionFinder = OpenFinder()
        AddHandler oFinder.OnTrade, Sub(p, b) oTraded = p

        ' A point target (the settings': an average true range above the close, ten bars on);
        ' ranked by the gain in money, the plans (each by its best position) come best first.
        oFinder.optPoint.PerformClick()
        oFinder.cmbRankBy.SelectedIndex = IOptionSearchSettings.enuOptionSearchObjective.enuGainDollar
        oFinder.RunFinder(False, IOptionFinderSettings.enuOptionFinderDirection.enuBullish)
        Dim adGains() As Double = Enumerable.Range(0, oFinder.tdbPlans.RowCount).Select(Function(i) CDbl(oFinder.tdbPlans(i, "GainDollar"))).ToArray
        Assert.Equal(2, adGains.Length)
        Assert.Equal(adGains.OrderByDescending(Function(d) d).ToArray, adGains)
        Assert.NotEqual(adGains(0), adGains(1))
        Assert.Equal("Long Call", CStr(oFinder.tdbPlans(0, "Template")))

        ' The best plan is chosen: its leg is in the chain and the prices, and Trade raises the plan that buys it.
        Dim oLeg As IOptionContract = oFinder.ctlOptionChain.grdChain.Rows.Cast(Of DataGridViewRow).Where(Function(r) CInt(r.Cells("Trade").Value) <> 0).Select(Function(r) CType(r.Tag, IOptionContract)).Single
        Assert.True(oLeg.Contract.Call)
        Assert.StartsWith("Long 1 IBM ", CStr(oFinder.tdbPrices(0, "Symbol")))
        oFinder.cmdTrade.PerformClick()
        Assert.NotNull(oTraded)
        Dim oOrder As ITradePlanOrder = oTraded.Steps(0).Conditions(0).Orders()(0)
        Assert.Equal(oLeg.Contract.Symbol, oOrder.OptionContract.Symbol)
        Assert.Equal(IOrder.enuOrderAction.enuBuy, oOrder.OrderAction)
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub BuildOptionNameNamesEachContractOfTheChainAsTheChainWindowAndTheDumpDo()
        Dim oWindow As IWindowInfo = Nothing
        Dim sDump As String = Path.Combine(msFolder, "chain.csv")
        Dim oChain As IOptionable = moDP.OptionData
        Assert.NotEmpty(oChain.Chain(True))

        For Each oContract As IOptionContract In oChain.Chain(True).Concat(oChain.Chain(False))
            With oContract.Contract
                Assert.Equal(.Symbol, VTUtility100.modOptionsUtils.BuildOptionName(.Call, "ibm", .ExpirationDate, .StrikePrice))
            End With
        Next

        ' The chain window lists each contract; a quantity typed in makes a position under that name.
        moManager.ShowOptionChain(CType(moDP, COTDPBase), False, "", "IBM", oWindow)
        Dim oChainControl As ctlOptionChain = CType(oWindow, frmOptionChain).ctlChain
        Dim colChosen As SortedList(Of String, CPositionInfo) = Nothing
        AddHandler oChainControl.SelectedContract, Sub(c) colChosen = c
        Assert.Equal(oChain.Chain(True).Count + oChain.Chain(False).Count, oChainControl.grdChain.Rows.Count)
        Dim oRow As DataGridViewRow = oChainControl.grdChain.Rows.Cast(Of DataGridViewRow).First(Function(r) Not CType(r.Tag, IOptionContract).Contract.Call)
        oRow.Cells("Trade").Value = -2
        Dim oPut As IOption = CType(oRow.Tag, IOptionContract).Contract
        Assert.Equal({oPut.Symbol}, colChosen.Keys.ToArray)
        Assert.Equal(-2.0F * oPut.Unit, colChosen(oPut.Symbol).Quantity)

        ' The dump of the nearest expiration writes each of its calls, then each of its puts, under its name.
        Dim dExpiration As Date = oChain.GetSortedChainGroupedByDate(True, Date.MaxValue).Keys(0)
        moManager.DumpOptionChain(CType(moDP, COTDPBase), sDump, dExpiration)
        Dim asLines() As String = File.ReadAllLines(sDump)
        Dim aoCalls() As IOptionContract = oChain.GetSortedChainGroupedByDate(True, Date.MaxValue)(dExpiration)
        Assert.Equal(1 + aoCalls.Length + 1 + aoCalls.Length, asLines.Length)
        Assert.Equal(aoCalls(0).Contract.Symbol, asLines(1).Split(","c)(2).Trim)
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub TheOptionFinderIsRefusedWithAMessageWhenTheBrokerHasNoAccount()
        Dim sError As String = String.Empty
        Assert.True(Broker.DeleteAllAccounts(sError), sError)
        Assert.Null(Broker.DefaultAccount)

        Assert.False(moManager.ShowOptionFinder(moDP, Nothing))
        Assert.True(WaitFor(Function() mcolMessages.Count = 1))
    End Sub

    <Fact>
    Public Sub ALetterTypedIntoTheMaxRiskIsRefused()
        Using oFinder As New ctlOptionFinder
            Dim oLetter As New KeyPressEventArgs("a"c)
            Dim oDigit As New KeyPressEventArgs("5"c)
            Dim oOnKeyPress As MethodInfo = GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
            oOnKeyPress.Invoke(oFinder.txtMaxRisk, {oLetter})
            oOnKeyPress.Invoke(oFinder.txtMaxRisk, {oDigit})
            Assert.True(oLetter.Handled)
            Assert.False(oDigit.Handled)
        End Using
    End Sub

    <Fact>
    Public Sub TheMaxMarginIsSavedWhenLeftAndANewFinderReadsItBack()
        Dim oFinder As ctlOptionFinder = OpenFinder()
        oFinder.txtMaxMargin.Text = "2500"
        GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oFinder.txtMaxMargin, {EventArgs.Empty})

        Assert.Equal("2500", OpenFinder().txtMaxMargin.Text)
        Assert.Empty(mcolMessages)
    End Sub

    <Fact>
    Public Sub TheNetPositionOfALongPutHasTheNegativeDeltaOfItsLeg()
        Dim sError As String = String.Empty
        Assert.True(moManager.SaveTemplate(OptionTemplate("Long Put", False), sError), sError)
        Dim oFinder As ctlOptionFinder = OpenFinder()
        oFinder.RunFinder(False, IOptionFinderSettings.enuOptionFinderDirection.enuBullish)
        Assert.Equal("Long Put", CStr(oFinder.tdbPlans(0, "Template")))

        ' The put's row shows its own (negative) delta, and the net position sums it with its sign.
        Dim nNet As Integer = oFinder.tdbPrices.RowCount - 1
        Assert.Equal("Net Position", CStr(oFinder.tdbPrices(nNet, "Symbol")))
        Assert.True(CSng(oFinder.tdbPrices(0, "Delta")) < 0)
        Assert.Equal(CSng(oFinder.tdbPrices(0, "Delta")), CSng(oFinder.tdbPrices(nNet, "Delta")), 4)
    End Sub

    <Fact>
    Public Sub WithoutTheThirdOptionsLicenceAStartedPlansFinderHasNoVolatilityViewer()
        Dim oPlan As ITradePlan = CTradePlanUtils.CreateEmptyPlan("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        oPlan.Started = True
        Dim oForm As New Form With {.ClientSize = New Drawing.Size(700, 740)}
        Dim oFinder As New ctlOptionFinder With {.Dock = DockStyle.Fill}
        oForm.Controls.Add(oFinder)
        oFinder.Initialize(moManager, moCoreLib, moDP, Nothing, "", 100, oPlan, moBrokerManager.DefaultBroker.OrderSupport)
        ' The custom strategy tab goes for a started plan, the volatility viewer for want of the licence.
        Assert.Equal({oFinder.tpOtionGrid}, oFinder.tabOptionAreas.TabPages.Cast(Of TabPage).ToArray)
    End Sub

    <Fact>
    Public Sub TheFinderOpenedOnARangeDrawnOnTheChartTakesTheRangesLossLevels()
        ' The saved target is a point; the user drew a range above the close, two weeks on, and opens the finder on it.
        Dim nLast As Integer = moDP.NumRec - 1
        Dim oRange As New VTGraphs100.CDrawRectangle
        oRange.Initialize(Nothing, Nothing, CType(moDP, COTDPBase))
        oRange.SetProperties(VTGraphs100.enuOPProperties.Date1, moDP.Date(nLast).AddDays(14))
        oRange.SetProperties(VTGraphs100.enuOPProperties.Value1, moDP.Close(nLast) + 10)
        oRange.SetProperties(VTGraphs100.enuOPProperties.Date2, moDP.Date(nLast).AddDays(21))
        oRange.SetProperties(VTGraphs100.enuOPProperties.Value2, moDP.Close(nLast) + 20)

        Dim oFinder As ctlOptionFinder = OpenFinder(oRange)
        Dim oSettings As COptionFinderSettings = CType(GetType(ctlOptionFinder).GetField("moSettings", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oFinder), COptionFinderSettings)
        Assert.True(oFinder.optRange.Checked)
        ' The range's second loss level is worked out, not left at the saved loss amount.
        Assert.NotEqual(oSettings.LossAmount, oSettings.AdjustedLossAmount2)
    End Sub

End Class
