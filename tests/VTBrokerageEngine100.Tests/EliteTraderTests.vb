' Runs the broker manager's Elite Trader path end to end against a StrategyRunnerHost on loopback,
' reached through the ForceServer entry written to ServerRouting.ini. The constructor clears the
' brokerage and paper broker files and starts the host with one user and one strategy. It then
' fills the shared globals the broker manager reads: credentials in an ini file, the publisher
' flag, and a data server and DP manager over a temp folder that holds IBM bars. The test maps the
' paper account to strategy 1, places orders through the default broker and polls the host until
' they arrive, and Dispose undoes the globals and files.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports DravoNo
Imports StrategyRunnerServer
Imports VTBrokerageEngine100
Imports VTUtility100

''' <summary>
''' Elite Trader publishing as the program joins it: the broker manager (with its paper broker) creates
''' the Elite trader manager when the program publishes, and it talks to the StrategyRunner stand-in
''' server on 127.0.0.1 that ServerRouting.ini names.
''' </summary>
Public Class EliteTraderTests
    Implements IDisposable

    ''' <summary>
    ''' One user, publisher with password secret, owns strategy 1 (Trend-Daily) through account 1,
    ''' the account the test's EliteAccount names by nAccountID.
    ''' </summary>
    Private Const USERS As String =
        "<StrategyRunnerServer>" &
        "<Strategy Id='1' Name='Trend-Daily' ShortName='TD' Owner='publisher' />" &
        "<User Name='publisher' Password='secret' CustNum='1001'><Account Id='1' Name='Publisher' MaxBPPercent='100' Strategies='1' /></User>" &
        "</StrategyRunnerServer>"

    Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "EliteTests" & Guid.NewGuid.ToString("N"))
    Private ReadOnly moHost As New StrategyRunnerHost
    Private moBrokerManager As CBrokerManager

    Public Sub New()
        Directory.CreateDirectory(msFolder)
        modOTError.InitError(msFolder, "Elite.log")
        ' Brokerage.vtd and PaperBroker.dat in the application folder would otherwise carry
        ' account settings and paper orders over from earlier runs.
        File.Delete(Path.Combine(modAppUtils.AppPath, "Brokerage.vtd"))
        File.Delete(Path.Combine(modAppUtils.AppPath, "PaperBroker.dat"))
        ' One IBM daily bar gives the data server built over this folder a price for the symbol
        ' the orders use.
        File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), {"Date,Time,Open,High,Low,Close,Volume", "2024-01-02,,100,101,99,100,1000"})
        Dim nPort As Integer = FreePort()
        moHost.Load(USERS)
        ' The host takes two ports. Only the first is written into ServerRouting.ini for the
        ' client to reach.
        moHost.Start(nPort, FreePort())
        ' ForceServer points the Elite connection at the host on loopback. The file is written to
        ' the application folder and deleted in Dispose.
        File.WriteAllText(Path.Combine(modAppUtils.AppPath, "ServerRouting.ini"), "[EliteTrader]" & vbCrLf & "ForceServer=127.0.0.1:" & nPort & vbCrLf)

        DravoNo.modMain.goProcess = New VTCore100.CProcessStatus
        modUtilityMain.goGlobals = New CGlobals
        modUtilityMain.goGlobals.goIni = New CIni(Path.Combine(msFolder, "VelmeVik.otd"))
        ' The user ID and password saved here match the host's user. OmniVestPublisher is set so
        ' the broker manager runs as a publisher; Dispose clears it because goGlobals is shared.
        modUtilityMain.goGlobals.goIni.SaveData("Registration", "UserID", "publisher")
        modUtilityMain.goGlobals.goIni.SaveData("Registration", "Password", "secret")
        modUtilityMain.goGlobals.OmniVestPublisher = True
        modUtilityMain.goOTProcessCallback = New VTCore100.CProcessCallback
        ' The data server reads bars from the temp folder and the DP manager is built on it. Both
        ' are shared globals that the broker manager is given later.
        VTProcess100.modMain.goDataServer = New VTProcess100.CDataServer(msFolder)
        VTProcess100.modMain.goDPMgr = New VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, New VTProcess100.CSymbolMgr)
        modUtilityMain.goOTUtility = New VTCore100.CCoreLib("Default")
        VTTradePlanEngine100.modTradePlanEngine.goSecurity = New VTVotingEngine100.CSecurity
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The broker manager is shut down while the host is still running. Only after that is the
        ' host stopped and the routing file and folder removed.
        If moBrokerManager IsNot Nothing Then moBrokerManager.Shutdown()
        modUtilityMain.goGlobals.OmniVestPublisher = False
        moHost.Dispose()
        File.Delete(Path.Combine(modAppUtils.AppPath, "ServerRouting.ini"))
        Directory.Delete(msFolder, True)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        Dim nPort As Integer = CType(oListener.LocalEndpoint, IPEndPoint).Port
        oListener.Stop()
        Return nPort
    End Function

    ''' <summary>
    ''' Polls for up to 10 seconds, pumping Windows Forms messages so that work posted to the UI
    ''' thread can run. It checks once more after the deadline, so a result arriving at the last
    ''' moment still counts.
    ''' </summary>
    Private Shared Function WaitFor(ByVal fnDone As Func(Of Boolean)) As Boolean
        Dim dEnd As Date = Now.AddSeconds(10)
        Do Until fnDone() OrElse Now > dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return fnDone()
    End Function

    <Fact>
    Public Sub AnOrderOfAnAccountTradedIntoEliteReachesTheServer()
        ' The paper account trades into the user's Elite strategy 1 (Trend-Daily).
        Dim oEliteAccounts As New CEliteAccountManager
        ' The mapping is saved in the brokerage database, so the broker manager created next reads
        ' Paper as trading into account 1's Trend-Daily.
        oEliteAccounts(CBrokerManager.PAPER_BROKER, "Paper") = New EliteAccount With {.bSendTrades = True, .sEliteAccount = "Trend-Daily", .nAccountID = 1}
        moBrokerManager = New CBrokerManager(VTProcess100.modMain.goDPMgr, Nothing, modUtilityMain.goOTUtility)
        modUtilityMain.goBrokerManager = moBrokerManager
        ' Initialize connects to Elite. The asserts confirm the connection and that only the
        ' mapped account, Paper, trades into it.
        moBrokerManager.Initialize(Nothing, VTProcess100.modMain.goDPMgr, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        Assert.True(moBrokerManager.EliteConnected)
        Assert.True(moBrokerManager.AccountTradedIntoElite("Paper"))
        Assert.False(moBrokerManager.AccountTradedIntoElite("Other"))

        Dim sToken As String = String.Empty
        Dim oDetails As New CTypePlaceOrderDetails With {.sAccountName = "Paper", .sSymbol = "IBM", .sCountry = "US", .sExchange = "NYSE", .nSymbolType = enuSymbolType.enuSymbolTypeStock,
                                                         .nOrderAction = IOrder.enuOrderAction.enuBuy, .nOrderType = IOrder.enuOrderType.enuLimit, .nOrderTIF = IOrder.enuTimeInForce.enuGTC, .fQuantity = 100, .dLimitPrice = 90}
        ' A GTC limit buy of 100 IBM at 90 is placed, and its token finds the order among the open
        ' orders so it can be sent to the server by hand.
        Assert.True(moBrokerManager.DefaultBroker.PlaceOrder(oDetails, sToken))
        moBrokerManager.SendOrderAndPositionToOmniVest(moBrokerManager.DefaultBroker.OpenOrderCollection.OrderByToken(sToken), Nothing)

        ' Server state is read under the host's lock while the host updates it. The wait passes
        ' once strategy 1 holds an IBM order for 100.
        Assert.True(WaitFor(Function()
                                SyncLock moHost.Lock
                                    Return moHost.Strategies(1).Orders.Values.Any(Function(p) p.Item.Symbol.Symbol = "IBM" AndAlso p.Item.Quantity = 100)
                                End SyncLock
                            End Function))

        ' A filled buy goes out with its position, which VTBrokerageEngine100 marks open with the exit date 1/1/1970: the server keeps it open.
        oDetails.nOrderType = IOrder.enuOrderType.enuMarket
        ' The same details are reused as a market order, and no send by hand follows. The wait
        ' passes only if placing the order gets an open IBM position to strategy 1.
        Assert.True(moBrokerManager.DefaultBroker.PlaceOrder(oDetails, sToken))
        Assert.True(WaitFor(Function()
                                SyncLock moHost.Lock
                                    Return moHost.Strategies(1).Positions.Values.Any(Function(p) Not p.Closed AndAlso p.Item.Symbol.Symbol = "IBM")
                                End SyncLock
                            End Function))
    End Sub

End Class
