Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>
''' The trade plan engine's windows as the program reaches them: the Quick Trade window, the
''' positions window and the engine's dialogs, over the broker manager (032) with its paper broker.
''' </summary>
Public Class TradeWindowTests
    Implements IDisposable

    Private Const ACCOUNT As String = "Paper"
    Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "TradeWindowTests" & Guid.NewGuid.ToString("N"))
    Private ReadOnly moCoreLib As VTCore100.CCoreLib
    Private ReadOnly moBrokerManager As VTBrokerageEngine100.CBrokerManager
    Private ReadOnly moManager As ITradePlanManager
    Private ReadOnly mcolMessages As New List(Of String)
    Private ReadOnly moMessageTimer As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        Directory.CreateDirectory(msFolder)
        modOTError.InitError(msFolder, "Windows.log")
        ClearProgramFiles()
        ' Ten trading days from Monday 1 January 2024, closing 100, 101 … 109.
        Dim colLines As New List(Of String) From {"Date,Time,Open,High,Low,Close,Volume"}
        Dim dDay As Date = #1/1/2024#
        For i As Integer = 0 To 9
            colLines.Add(String.Format("{0:yyyy-MM-dd},,{1},{2},{3},{4},1000", dDay, 100 + i, 101 + i, 99 + i, 100 + i))
            dDay = dDay.AddDays(If(dDay.DayOfWeek = DayOfWeek.Friday, 3, 1))
        Next
        File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), colLines)

        DravoNo.modMain.goProcess = New VTCore100.CProcessStatus
        VTUtility100.modUtilityMain.goGlobals = New VTUtility100.CGlobals With {.Mode = enuMode.REAL_MODE}
        VTProcess100.modMain.goDataServer = New VTProcess100.CDataServer(msFolder)
        DravoNo.modMain.goIDataServer = VTProcess100.modMain.goDataServer
        VTProcess100.modMain.goDPMgr = New VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, New VTProcess100.CSymbolMgr)
        VTProcess100.modMain.goAnalyzeServer = New VTProcess100.CAnalyzeServer(VTProcess100.modMain.goDataServer, New VTPatternEngine100.CPatternManager)
        moCoreLib = New VTCore100.CCoreLib("Default")
        VTUtility100.modUtilityMain.goOTUtility = moCoreLib
        modTradePlanEngine.goSecurity = New VTVotingEngine100.CSecurity
        modTradePlanEngine.gcolTemplates = Nothing
        ' The program's start: the broker manager with its paper broker and trade plan manager.
        moBrokerManager = New VTBrokerageEngine100.CBrokerManager(VTProcess100.modMain.goDPMgr, VTProcess100.modMain.goAnalyzeServer, moCoreLib)
        VTUtility100.modUtilityMain.goBrokerManager = moBrokerManager
        moBrokerManager.Initialize(Nothing, VTProcess100.modMain.goDPMgr, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        moManager = moBrokerManager.TradePlanManager
        ' The message boxes the windows show are read and closed as they come (Mono's message box is a form).
        AddHandler moMessageTimer.Tick, Sub()
                                            For Each oBox As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                                mcolMessages.Add(CStr(oBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oBox)))
                                                oBox.Close()
                                            Next
                                        End Sub
        moMessageTimer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        moMessageTimer.Dispose()
        moBrokerManager.Shutdown()
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            oForm.Dispose()
        Next
        ClearProgramFiles()
        If Environment.GetEnvironmentVariable("TRD_KEEP") Is Nothing Then Directory.Delete(msFolder, True)
    End Sub

    Private Shared Sub ClearProgramFiles()
        Dim sApp As String = VTUtility100.modAppUtils.AppPath
        File.Delete(Path.Combine(sApp, "Brokerage.vtd"))
        File.Delete(Path.Combine(sApp, "PaperBroker.dat"))
    End Sub

    Private Function Broker() As IBrokerClient
        Return moBrokerManager.DefaultBroker
    End Function

    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().SingleOrDefault(Function(f) f.Visible)
    End Function

    Private Shared Function Find(Of T As Control)(ByVal oParent As Control, ByVal sName As String) As T
        Return CType(oParent.Controls.Find(sName, True).Single(), T)
    End Function

    ''' <summary>Types into a text box and presses a key there, as the user does.</summary>
    Private Shared Sub TypeInto(ByVal oBox As TextBox, ByVal sText As String, Optional ByVal nKey As Keys = Keys.None)
        oBox.Text = sText
        If nKey <> Keys.None Then
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oBox, {New KeyEventArgs(nKey)})
        End If
    End Sub

    ''' <summary>Clicks the named button of the modal dialog of type T once it shows; the timer stops when it has.</summary>
    Private Shared Function AnswerDialog(Of T As Form)(ByVal sButton As String) As System.Windows.Forms.Timer
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDialog As T = OpenForm(Of T)()
                                    If oDialog Is Nothing Then Exit Sub
                                    oTimer.Stop()
                                    Find(Of Button)(oDialog, sButton).PerformClick()
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    Private Shared Function WaitFor(ByVal fnDone As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 100
            If fnDone() Then Return True
            Application.DoEvents()
            Thread.Sleep(50)
        Next
        Return fnDone()
    End Function

    ''' <summary>View &gt; Quick Trade, then a symbol typed in its order control with Enter.</summary>
    Private Function QuickTradeFor(ByVal sSymbol As String) As frmTradeQuick
        moManager.ShowQuickTrade(Nothing)
        Dim oForm As frmTradeQuick = OpenForm(Of frmTradeQuick)()
        TypeInto(Find(Of TextBox)(oForm, "txtOrderSymbol"), sSymbol, Keys.Enter)
        Return oForm
    End Function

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

        Assert.False(oConfirm.Enabled OrElse oDataWarning.Enabled)
        Assert.Empty(mcolMessages)
        Assert.True(WaitFor(Function() Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock)))
        Assert.Equal(100.0F, Broker.OpenPositionCollection.Position(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock).Position("IBM", enuSymbolType.enuSymbolTypeStock).AggregateQuantity)
        Assert.Equal(IOrder.enuOrderAction.enuBuy, Broker.HistOrderCollection.Orders.Single.OrderAction)
        ' the window's positions list shows the new position
        Dim oPositions As ctlTradePositions = Find(Of ctlTradePositions)(oForm, "ctlTradePositions")
        Assert.True(WaitFor(Function() oPositions.NumPositions = 1))
    End Sub

    <Fact>
    Public Sub QuickTradeRefusesAnOrderWithoutQuantity()
        Dim oForm As frmTradeQuick = QuickTradeFor("IBM")
        TypeInto(Find(Of TextBox)(oForm, "txtOrderQuantity"), "")

        Find(Of Button)(oForm, "cmdSubmit").PerformClick()

        Assert.True(WaitFor(Function() mcolMessages.Count > 0))
        Assert.Equal("Step 1, condition 1: the order has no quantity.", mcolMessages.Single)
        Assert.Equal(0, Broker.OpenOrderCollection.NumOrders + Broker.HistOrderCollection.NumOrders)
    End Sub

    ''' <summary>The shipped Default plan on IBM, entered at the market: a long position with its stop at the broker.</summary>
    Private Sub EnterDefaultPlan()
        Dim sError As String = String.Empty
        Dim oDP As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        Assert.True(moManager.CreateTradePlanAuto(oDP, oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), "Default", "Default", ACCOUNT, IOrder.enuOrderAction.enuBuy, 100, False, sError), sError)
        Assert.True(WaitFor(Function() HasPosition()))
    End Sub

    Private Function HasPosition() As Boolean
        Return Broker.OpenPositionCollection.ContainsPosition(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock)
    End Function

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
        ' the plan's stop behind the fill works at the broker
        Dim tdbOpen As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Find(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(oForm, "tdbSummaryOpenOrders")
        Assert.Equal(1, tdbOpen.RowCount)
        Assert.Equal("Sell", tdbOpen.Rows(0).Cells("OrderAction").FormattedValue)
    End Sub

    <Fact>
    Public Sub TheCloseDialogsAnswerDecidesWhetherThePlanClosesItsPosition()
        Dim sError As String = String.Empty
        EnterDefaultPlan()

        AnswerDialog(Of frmTradeClose)("cmdCancel")
        Assert.True(moManager.CloseTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock, True, sError), sError)
        Assert.True(HasPosition())
        Assert.True(moManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock))

        AnswerDialog(Of frmTradeClose)("cmdSubmit")
        Assert.True(moManager.CloseTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock, True, sError), sError)
        Assert.True(WaitFor(Function() Not HasPosition()))
        Assert.Equal(0, Broker.OpenOrderCollection.NumOrders)
    End Sub

    <Fact>
    Public Sub TheTradeManagerFromQuickTradeSubmitsThePlanOfItsTradePanel()
        Dim oQuick As frmTradeQuick = QuickTradeFor("IBM")
        oQuick.Menu.MenuItems("mnuView").MenuItems(0).PerformClick()

        Dim oForm As frmTradeManager = OpenForm(Of frmTradeManager)()
        Dim ctlTrade As ctlTrade = Find(Of ctlTrade)(oForm, "ctlTrade")
        Assert.True(ctlTrade.Visible)
        Assert.Equal("IBM - IBM", Find(Of Label)(ctlTrade, "lblSymbol").Text)
        TypeInto(Find(Of TextBox)(ctlTrade, "txtOrderQuantity"), "100")
        AnswerDialog(Of frmDataNotCurrent)("cmdSubmit")
        Find(Of Button)(ctlTrade, "cmdSubmit").PerformClick()

        Assert.Empty(mcolMessages)
        Assert.True(WaitFor(Function() HasPosition()))
        Assert.False(oForm.Visible)
    End Sub

    <Fact>
    Public Sub QuickTradeOnASymbolWithARunningPlanAddsItsOrderToThePlan()
        EnterDefaultPlan()

        Dim oForm As frmTradeQuick = QuickTradeFor("IBM")
        Assert.Equal("IBM - IBM", Find(Of Label)(oForm, "lblSymbol").Text)
        Find(Of RadioButton)(oForm, "optOrderSell").Checked = True
        TypeInto(Find(Of TextBox)(oForm, "txtOrderQuantity"), "100")
        AnswerDialog(Of frmTradeConfirm)("cmdSubmit")
        AnswerDialog(Of frmDataNotCurrent)("cmdSubmit")
        Find(Of Button)(oForm, "cmdSubmit").PerformClick()

        Assert.True(WaitFor(Function() Not HasPosition()))
        Assert.Empty(mcolMessages)
    End Sub

End Class
