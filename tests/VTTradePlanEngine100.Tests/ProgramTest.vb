Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>
''' What the trade plan engine's tests start from, as the program's start joins it: ten trading days
''' of IBM on the data feed, the data manager, analysis manager and utility object, and the broker
''' manager (VTBrokerageEngine100) with its paper broker and trade plan manager (StartBrokerage); the user's answer
''' to the message boxes (AnswerMessageBoxes).
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected Const ACCOUNT As String = "Paper"
    Protected ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), Me.GetType().Name & Guid.NewGuid.ToString("N"))
    Protected ReadOnly moCoreLib As VTCore100.CCoreLib
    Protected moBrokerManager As VTBrokerageEngine100.CBrokerManager
    Protected ReadOnly mcolMessages As New List(Of String)
    Private ReadOnly moMessageTimer As New System.Windows.Forms.Timer With {.Interval = 50}

    Protected Sub New()
        Directory.CreateDirectory(msFolder)
        modOTError.InitError(msFolder, "Engine.log")
        ClearProgramFiles()
        WriteBars("IBM", 100)

        DravoNo.modMain.goMouse = New VTUtility100.CBusy
        DravoNo.modMain.goProcess = New VTCore100.CProcessStatus
        VTUtility100.modUtilityMain.goGlobals = New VTUtility100.CGlobals
        VTProcess100.modMain.goDataServer = New VTProcess100.CDataServer(msFolder)
        DravoNo.modMain.goIDataServer = VTProcess100.modMain.goDataServer
        VTProcess100.modMain.goDPMgr = New VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, New VTProcess100.CSymbolMgr)
        VTProcess100.modMain.goAnalyzeServer = New VTProcess100.CAnalyzeServer(VTProcess100.modMain.goDataServer, New VTPatternEngine100.CPatternManager)
        moCoreLib = New VTCore100.CCoreLib("Default")
        VTUtility100.modUtilityMain.goOTUtility = moCoreLib
        modTradePlanEngine.goSecurity = New VTVotingEngine100.CSecurity
        modTradePlanEngine.gcolTemplates = Nothing
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        moMessageTimer.Dispose()
        If moBrokerManager IsNot Nothing Then moBrokerManager.Shutdown()
        VTProcess100.modMain.goDataServer.Disconnect()
        ClearProgramFiles()
        Directory.Delete(msFolder, True)
    End Sub

    ''' <summary>Ten trading days of the symbol from Monday 1 January 2024, closing nClose, nClose + 1 … nClose + 9, each a point either side, and no trades yet.</summary>
    Protected Sub WriteBars(ByVal sSymbol As String, ByVal nClose As Integer)
        Dim colLines As New List(Of String) From {"Date,Time,Open,High,Low,Close,Volume"}
        Dim dDay As Date = #1/1/2024#
        For i As Integer = 0 To 9
            colLines.Add(String.Format("{0:yyyy-MM-dd},,{1},{2},{3},{4},1000", dDay, nClose + i, nClose + 1 + i, nClose - 1 + i, nClose + i))
            dDay = dDay.AddDays(If(dDay.DayOfWeek = DayOfWeek.Friday, 3, 1))
        Next
        File.WriteAllLines(Path.Combine(msFolder, sSymbol & ".csv"), colLines)
        File.WriteAllText(Path.Combine(msFolder, sSymbol & ".ticks"), "")
    End Sub

    ''' <summary>The brokerage's files beside the program: its database, the paper broker's state, the templates the tests add, and the test's own files.</summary>
    Private Sub ClearProgramFiles()
        Dim sApp As String = VTUtility100.modAppUtils.AppPath
        File.Delete(Path.Combine(sApp, "Brokerage.vtd"))
        File.Delete(Path.Combine(sApp, "PaperBroker.dat"))
        File.Delete(Path.Combine(sApp, "TradePlans", "Breakout.ott"))
        For Each sFile As String In ProgramFiles()
            File.Delete(sFile)
        Next
    End Sub

    ''' <summary>The other files beside the program that a test's jobs write, cleared before and after it (it runs before the test's own start).</summary>
    Protected Overridable Function ProgramFiles() As IEnumerable(Of String)
        Return New String() {}
    End Function

    ''' <summary>The program's start: the broker manager, initialized, as goBrokerManager.</summary>
    Protected Function StartBrokerage() As ITradePlanManager
        moBrokerManager = New VTBrokerageEngine100.CBrokerManager(VTProcess100.modMain.goDPMgr, VTProcess100.modMain.goAnalyzeServer, moCoreLib)
        VTUtility100.modUtilityMain.goBrokerManager = moBrokerManager
        moBrokerManager.Initialize(Nothing, VTProcess100.modMain.goDPMgr, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        Return moBrokerManager.TradePlanManager
    End Function

    ''' <summary>The program ends and starts again.</summary>
    Protected Function RestartBrokerage() As ITradePlanManager
        moBrokerManager.Shutdown()
        modTradePlanEngine.gcolTemplates = Nothing
        Return StartBrokerage()
    End Function

    Protected Sub AppendTicks(ByVal ParamArray asTicks() As String)
        File.AppendAllText(Path.Combine(msFolder, "IBM.ticks"), String.Join(vbLf, asTicks) & vbLf)
    End Sub

    ''' <summary>A plan whose first step buys a call (or a put) for all of the plan's quantity at the market, and whose second step is empty.</summary>
    Protected Shared Function BuyOption(ByVal bCall As Boolean) As ITradePlan
        Dim oPlan As ITradePlan = New CTradePlan
        Dim oStep As ITradeStep = New CTradeStep
        Dim oCondition As ITradeCondition = New CTradeCondition
        Dim oOrder As ITradePlanOrder = New CTradePlanOrder
        oOrder.OrderClass = If(bCall, IOrder.enuOrderClass.enuCall, IOrder.enuOrderClass.enuPut)
        oOrder.OrderAction = IOrder.enuOrderAction.enuBuy
        oOrder.OrderType = IOrder.enuOrderType.enuMarket
        oOrder.OrderTIF = IOrder.enuTimeInForce.enuGTC
        oOrder.QuantityPercent = 100
        oCondition.ConditionType = ITradeCondition.enuConditionType.enuOrder
        oCondition.VirtualType = ITradeCondition.enuVirtualType.enuNone
        oCondition.NextStep = 1
        oCondition.Orders().Add(oOrder)
        oStep.Conditions.Add(oCondition)
        oPlan.Steps.Add(oStep)
        oPlan.Steps.Add(New CTradeStep)
        oPlan.LongSide = True
        oPlan.IdentifyLegs()
        Return oPlan
    End Function

    ''' <summary>Waits for the feed's trades, which come on this thread's message loop (the manager's windows made it the program's window thread).</summary>
    Protected Shared Function WaitFor(ByVal fnDone As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 100
            If fnDone() Then Return True
            Application.DoEvents()
            Thread.Sleep(50)
        Next
        Return fnDone()
    End Function

    Protected Function Broker() As IBrokerClient
        Return moBrokerManager.DefaultBroker
    End Function

    ''' <summary>From now on the message boxes the windows show are read (fnRead) into mcolMessages and closed as they come (Mono's message box is a form).</summary>
    Protected Sub AnswerMessageBoxes(ByVal fnRead As Func(Of Form, String))
        AddHandler moMessageTimer.Tick, Sub()
                                            For Each oBox As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                                mcolMessages.Add(fnRead(oBox))
                                                oBox.Close()
                                            Next
                                        End Sub
        moMessageTimer.Start()
    End Sub

    ''' <summary>A message box's message.</summary>
    Protected Shared Function MessageText(ByVal oBox As Form) As String
        Return CStr(oBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oBox))
    End Function

End Class
