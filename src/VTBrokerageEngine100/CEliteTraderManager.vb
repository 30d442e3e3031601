' Sends a brokerage's orders and positions for configured strategies to a remote strategy server
' through moStrategyRunnerAPI. Each send happens either at once on the caller's thread or later
' through moEliteQueue, which a worker thread started in the constructor drains. The Save* methods
' convert broker IOrder/IPosition objects with the Create* helpers, wrap them in a
' CEliteThreadMessage and pass it to ExecuteEliteMethod; a False result queues the message, and
' the worker retries it until it succeeds or mbExit is set. Connect runs one verify pass that
' compares local positions and orders with the server and offers to close or cancel mismatches.
' Publish failures collect in msOmniVestErrors under their own lock: PublishSystemStarted clears
' it, PublishSystemFinished reads it, and Shutdown stops the worker and disconnects.
Imports System.Text
Imports System.Threading
Imports StrategyRunner
Imports DravoNo
Imports EvveRen
Imports VTUtility100

Friend Class CEliteTraderManager

    ''' <summary>
    ''' Only the starting capacity of moEliteQueue; the Queue grows past it as needed, so this is
    ''' not a limit on pending messages.
    ''' </summary>
    Private Const INITIALQUEUECAPACITY As Integer = 1000

    ''' <summary>
    ''' Created lazily by InitializeStrategyRunner and then reused for every reconnect or mode
    ''' change; it is Nothing until the first initialization.
    ''' </summary>
    Private moStrategyRunnerAPI As StrategyRunner.StrategyRunnerAPI
    Friend moOTUtility As IOTUtility
    ''' <summary>
    ''' Read from the Registration section in the constructor; ValidateUser reloads both values
    ''' whenever the user ID is still empty, so credentials entered after startup are picked up.
    ''' </summary>
    Private msUserID As String
    Private msPassword As String

    ''' <summary>
    ''' Runs DoEliteTraderSend from construction until Shutdown sets mbExit.
    ''' </summary>
    Private moThreadElite As Thread
    ''' <summary>
    ''' Shared between producers (AddToEliteQueue) and the worker, which copies and clears it in one
    ''' batch; every access goes through moEliteLock.
    ''' </summary>
    Private moEliteQueue As Queue(Of CEliteThreadMessage)
    Private moEliteLock As ReaderWriterLockSlim
    ''' <summary>
    ''' Written only by Shutdown; the worker checks it between queued messages and at the end of
    ''' each loop pass.
    ''' </summary>
    Private mbExit As Boolean

    ''' <summary>
    ''' Guards msOmniVestErrors, which the worker and the immediate-send paths append to while
    ''' PublishSystemStarted/Finished reset or read it from other threads.
    ''' </summary>
    Private moOmniVestErrorsLock As ReaderWriterLockSlim
    ''' <summary>
    ''' Holds one line per failed publish, such as "ORDER &lt;description&gt;: &lt;error&gt;"; it is
    ''' empty right after PublishSystemStarted.
    ''' </summary>
    Private msOmniVestErrors As String

    ''' <summary>
    ''' Filled by LoadEliteStrategies from the server's owned strategies; GetEnabledEliteAccounts
    ''' does nothing while this is zero and only accepts account IDs found in manEliteStrategyIDs.
    ''' </summary>
    Private mnEliteStrategyCount As Integer
    Private manEliteStrategyIDs() As Integer

    Public mbEliteDeferredCompleted As Boolean

    ''' <summary>
    ''' The worker thread starts here, so from this point it polls the queue every 100 ms until
    ''' Shutdown.
    ''' </summary>
    Public Sub New(ByVal oOTUtility As IOTUtility)
        Dim oUtil As New CUtility
        moOTUtility = oOTUtility
        ' Empty defaults make ValidateUser try the ini again later, and it fails only if the user
        ' ID is still empty then.
        msUserID = goGlobals.goIni.LoadData("Registration", "UserID", "")
        msPassword = goGlobals.goIni.LoadData("Registration", "Password", "")
        moEliteQueue = New Queue(Of CEliteThreadMessage)(INITIALQUEUECAPACITY)
        moEliteLock = New ReaderWriterLockSlim
        msOmniVestErrors = String.Empty
        moOmniVestErrorsLock = New ReaderWriterLockSlim

        ' IsBackground keeps its default of False, so this loop keeps the process alive until
        ' Shutdown sets mbExit.
        moThreadElite = New System.Threading.Thread(AddressOf DoEliteTraderSend)
        moThreadElite.Name = "EliteTrader"
        moThreadElite.Start()
    End Sub

    Friend Sub CreateObjects()

    End Sub

    ''' <summary>
    ''' Only the broker's default account is checked. When it appears in listEliteAccounts, its open
    ''' positions and orders are sent in one verify message executed at once with bHistorical and
    ''' bNotifyClients both False.
    ''' </summary>
    Friend Sub Connect(ByVal oBroker As IBrokerClient, ByVal listEliteAccounts As SortedList(Of String, Integer))
        Dim bEliteTrading As Boolean
        Dim sAccount As String
        Dim sBroker As String
        Dim nStrategyID As Integer
        Dim oListInitialPositions As List(Of PublisherPosition) = New List(Of PublisherPosition)
        Dim oListInitialOrders As List(Of PublisherOrder) = New List(Of PublisherOrder)

        Try
            If oBroker Is Nothing Then Return
            sAccount = oBroker.DefaultAccount.AccountName
            ' bEliteTrading stays False when the list is Nothing or empty, which also keeps the
            ' Item lookup below from running.
            If listEliteAccounts IsNot Nothing AndAlso listEliteAccounts.Count > 0 Then
                bEliteTrading = listEliteAccounts.ContainsKey(sAccount)
            End If
            ' Called in both cases, so the utility's flag is also reset to False when the default
            ' account is not an enabled elite account.
            moOTUtility.SetEliteTraderConnection(bEliteTrading)
            If bEliteTrading Then
                sBroker = oBroker.Broker
                ' Safe to index here because ContainsKey above confirmed the key.
                nStrategyID = listEliteAccounts.Item(sAccount)
                For Each oPositionManager As IPositionManager In oBroker.OpenPositionCollection.PositionsByAccount(sAccount)
                    For Each oPosition As IPosition In oPositionManager.Positions
                        ' Equity 0 is passed so the converters leave the quantity percentages
                        ' unset for this snapshot.
                        oListInitialPositions.Add(CreateOmniVestPositionFromOTPosition(oPosition, sBroker, sAccount, nStrategyID, 0))
                    Next
                Next
                For Each oOrder As IOrder In oBroker.OpenOrderCollection.Orders
                    oListInitialOrders.Add(CreateOmniVestOrderFromOTOrder(oOrder, sBroker, nStrategyID, 0))
                Next
                ' The result is discarded, so a failed verify is not queued for retry; its error
                ' only lands in msOmniVestErrors. Its dialogs run on this calling thread.
                ExecuteEliteMethod(New CEliteThreadMessage(sBroker, sAccount, nStrategyID, oListInitialPositions, oListInitialOrders), False, False)
            End If
        Catch ex As Exception
            modOTError.LogError(ex, Err.Number, Err.Description, True)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the localhost or live server mode from ServerGameMode and skips all work when an API
    ''' object already exists in that mode, unless bForce is True.
    ''' </summary>
    Friend Sub InitializeStrategyRunner(ByVal bForce As Boolean)
        Dim enuServerMode As TELDAREL.modCommDataFeed.enuDataMode

        enuServerMode = If(goGlobals.ServerGameMode, TELDAREL.modCommDataFeed.enuDataMode.enuLocalhostMode, TELDAREL.modCommDataFeed.enuDataMode.enuLiveMode)
        If Not moStrategyRunnerAPI Is Nothing AndAlso moStrategyRunnerAPI.Mode = enuServerMode AndAlso Not bForce Then Return
        goOTProcessCallback.DownloadWEBIniFile(False)
        ' The existing API object is kept and just re-initialized below, so a mode switch reuses
        ' the same instance.
        If moStrategyRunnerAPI Is Nothing Then moStrategyRunnerAPI = New StrategyRunner.StrategyRunnerAPI

        ' The timeout comes from the OmniVest/Timeout key of Nirvana.INI with a default of "180".
        ' Integer.Parse throws on a non-numeric value, and ConnectStrategyRunner catches that and
        ' reports it as a connection failure.
        Dim nTimeout As Integer = Integer.Parse(CIni.LoadStringFromIni(New CUtility().GetDirectoryCommonApplicationData() + "\Nirvana.INI", "OmniVest", "Timeout", "180"))

        moStrategyRunnerAPI.Initialize(msUserID, msPassword, Application.ProductName, Application.ProductVersion, nTimeout, enuServerMode, String.Empty)
    End Sub

    ''' <summary>
    ''' Always forces re-initialization, so current credentials and mode are applied before
    ''' connecting. On failure it fills sError, logs the full exception and shows a modal error box,
    ''' then returns False.
    ''' </summary>
    Friend Function ConnectStrategyRunner(ByRef sError As String) As Boolean
        Try
            modMain.goProcess.ProcessMajor = TL("Connecting to Elite Trader server...")
            goOTProcessCallback.PreventShadows(True)
            InitializeStrategyRunner(True)
            moStrategyRunnerAPI.Connect()
            modMain.goProcess.ProcessMajor = TL("Connect to Elite Trader server succeeded.")
            goOTProcessCallback.PreventShadows(True)
            Return True
        Catch ex As Exception
            sError = ex.Message
            modOTError.Log("Can't connect to Elite Trader server: " & ex.ToString)
            MessageBox.Show("Can't connect to Elite Trader server: " & vbNewLine & sError, "Elite Trader Connection Error")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exceptions are logged rather than rethrown, so Shutdown still completes when the disconnect
    ''' fails.
    ''' </summary>
    Friend Sub DisconnectStrategyRunner()
        Try
            If Not moStrategyRunnerAPI Is Nothing Then moStrategyRunnerAPI.Disconnect()
        Catch ex As Exception
            modOTError.LogError(ex, Err.Number, Err.Description, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike ValidateConnection, which returns True when the publisher flag is off, this returns
    ''' False in that case even if the API object is connected.
    ''' </summary>
    Friend ReadOnly Property Connected() As Boolean
        Get
            If Not goGlobals.OmniVestPublisher Then Return False
            If moStrategyRunnerAPI Is Nothing OrElse Not moStrategyRunnerAPI.Connected Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Must run before GetEnabledEliteAccounts, which relies on the count and ID array filled here.
    ''' </summary>
    Friend Sub LoadEliteStrategies()
        Dim asStrategyNames() As String
        Dim sError As String

        If Not GetStrategyNames(mnEliteStrategyCount, manEliteStrategyIDs, asStrategyNames, sError) Then
            modOTError.Log(TL("Elite Trader Settings Error: '%1'", sError))
        End If
        ' ReDim with upper bound -1 gives an empty array, so Contains in GetEnabledEliteAccounts
        ' works on a Nothing result. For example, a failed connection leaves the array empty and
        ' no account is enabled.
        If manEliteStrategyIDs Is Nothing Then ReDim manEliteStrategyIDs(-1)
    End Sub

    ''' <summary>
    ''' Adds (account name, strategy ID) pairs to the caller's list for every account whose ini
    ''' entry is enabled and whose ID the server reports as owned. SortedList.Add throws on a
    ''' duplicate key, and the catch below then logs it and skips the remaining accounts.
    ''' </summary>
    Friend Sub GetEnabledEliteAccounts(ByVal oBroker As IBrokerClient, ByRef listAccounts As SortedList(Of String, Integer))
        Dim nStrategyID As Integer

        Try
            If oBroker Is Nothing Then Return
            Dim oAccount As IAccount
            Dim oIni As CIni
            Dim sBroker As String

            If oBroker.Connected AndAlso oBroker.AccountCollection.NumAccounts > 0 AndAlso mnEliteStrategyCount > 0 Then
                oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                sBroker = oBroker.Broker
                For Each oAccount In oBroker.AccountCollection.Accounts
                    ' The enable flag sits in section "TradeProcessor_EliteTrader_<broker>" under
                    ' the account name and defaults to False when missing.
                    If oIni.LoadData("TradeProcessor_EliteTrader_" & sBroker, oAccount.AccountName, False) Then
                        ' The strategy ID is stored under "<account>_EliteAccountID" in the same
                        ' section and defaults to -1.
                        nStrategyID = oIni.LoadData("TradeProcessor_EliteTrader_" & sBroker, oAccount.AccountName & "_EliteAccountID", -1)
                        ' For example, with owned IDs {12, 57}, an account set to 57 is added,
                        ' while one set to 99 or left at -1 is skipped.
                        If nStrategyID > 0 AndAlso manEliteStrategyIDs.Contains(nStrategyID) Then
                            listAccounts.Add(oAccount.AccountName, nStrategyID)
                        End If
                    End If
                Next
                oIni.Dispose()
            End If
        Catch ex As Exception
            modOTError.LogError(ex, Err.Number, Err.Description, True)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the connection (which may reconnect and show a dialog) and the user, then copies
    ''' ID and name pairs from StrategiesOwned into parallel arrays. When the publisher flag is off
    ''' it only logs and returns True, leaving the arrays as passed.
    ''' </summary>
    Friend Function GetStrategyNames(ByRef nStrategyCount As Integer, ByRef anStrategyIDs() As Integer, ByRef asStrategyNames() As String, ByRef sError As String) As Boolean
        Try
            If Not ValidateConnection(sError) Then Return False
            If Not ValidateUser(sError) Then Return False
            If goGlobals.OmniVestPublisher Then
                Try
                    nStrategyCount = moStrategyRunnerAPI.StrategiesOwned.Count
                    ' With zero owned strategies this is ReDim(-1), which gives empty arrays and
                    ' no loop iterations.
                    ReDim anStrategyIDs(nStrategyCount - 1)
                    ReDim asStrategyNames(anStrategyIDs.Count - 1)
                    For nIndex As Integer = 0 To nStrategyCount - 1
                        anStrategyIDs(nIndex) = moStrategyRunnerAPI.StrategiesOwned(nIndex).Id
                        asStrategyNames(nIndex) = moStrategyRunnerAPI.StrategiesOwned(nIndex).Name
                    Next nIndex
                Catch ex As Exception
                    sError = ex.Message
                    modOTError.LogError(ex, Err.Number, Err.Description, True)
                End Try
            Else
                modOTError.Log("Not OmniVest, nor EliteServer is set in Nirvana.INI file. Some OmniVest/Elite funtions may not work properly.")
            End If
            Return True
        Catch ex As Exception
            ' An empty sError means the failure happened before any message was set, so a generic
            ' connection text is returned; otherwise the existing message is kept and the
            ' exception is logged.
            If sError Is Nothing OrElse sError.Length = 0 Then
                sError = TL("Elite Connection not detected.")
                Return False
            Else
                modOTError.LogError(ex, Err.Number, Err.Description, True)
                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Connects if needed, then forwards the system ID and start date; any exception becomes False
    ''' with its message in sError.
    ''' </summary>
    Friend Function CleanupSystem(ByVal nSystemId As Integer, ByVal dStartDate As Date, ByRef sError As String) As Boolean
        Try
            If Not ValidateConnection(sError) Then Return False
            moStrategyRunnerAPI.CleanupSystem(nSystemId, dStartDate, False)
            Return True
        Catch ex As Exception
            modOTError.LogError(ex, Err.Number, Err.Description, True)
            sError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears the accumulated publish errors first, so a later PublishSystemFinished reports only
    ''' failures since this start. The clearing happens even when the connection check then fails.
    ''' </summary>
    Public Function PublishSystemStarted(ByVal nSystemId As Integer, ByRef sErrors As String) As Boolean

        Try
            moOmniVestErrorsLock.EnterWriteLock()
            Try : msOmniVestErrors = String.Empty
            Finally : moOmniVestErrorsLock.ExitWriteLock() : End Try
            If Not ValidateConnection(sErrors) Then Return False
            moStrategyRunnerAPI.PublishSystemStarted(nSystemId)
            Return True
        Catch ex As Exception
            sErrors = ex.Message
            modOTError.LogError(ex, Err.Number, Err.Description, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the finish call succeeds, no publish errors have built up since
    ''' PublishSystemStarted, and sClientErrors is empty. The server-side error text goes out
    ''' through sServerErrors.
    ''' </summary>
    Public Function PublishSystemFinished(ByVal nSystemId As Integer, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal oClientOrders As List(Of PublisherOrder), ByVal oClientPositions As List(Of PublisherPosition), ByVal sClientErrors As String, ByRef sServerErrors As String) As Boolean
        Dim sError As String
        Dim sPublishError As String

        Try
            ' A snapshot of the errors at entry becomes the start of the text returned to the
            ' caller.
            moOmniVestErrorsLock.EnterReadLock()
            Try : sServerErrors = msOmniVestErrors
            Finally : moOmniVestErrorsLock.ExitReadLock() : End Try
            ' A connection failure is appended only to the returned string, not to
            ' msOmniVestErrors.
            If Not ValidateConnection(sError) Then
                moOmniVestErrorsLock.EnterWriteLock()
                Try : sServerErrors = sServerErrors & vbNewLine & sError & vbNewLine
                Finally : moOmniVestErrorsLock.ExitWriteLock() : End Try
                Return False
            End If
            Dim bCleanupFailed As Boolean
            bCleanupFailed = Not moStrategyRunnerAPI.PublishSystemFinished(nSystemId, dStartDate, dEndDate, oClientOrders, oClientPositions, sClientErrors, sPublishError)
            ' sPublishError is added to the reply, but only the API's Boolean result decides
            ' bCleanupFailed.
            If Not sPublishError = String.Empty Then sServerErrors = sServerErrors & vbNewLine & sPublishError
            Dim bNoErrors As Boolean
            ' Read again because the worker may have appended errors since the snapshot above; any
            ' such error makes the result False.
            moOmniVestErrorsLock.EnterReadLock()
            Try : bNoErrors = msOmniVestErrors = String.Empty
            Finally : moOmniVestErrorsLock.ExitReadLock() : End Try
            ' VB string comparison treats Nothing as equal to String.Empty, so a Nothing
            ' sClientErrors counts as no client errors. For example, API success, no stored errors
            ' and "" give True, while one failed queued order gives False.
            Return Not bCleanupFailed AndAlso bNoErrors AndAlso sClientErrors = String.Empty
        Catch ex As Exception
            ' Here the reply is rebuilt from the stored errors plus the exception message, which
            ' replaces whatever sServerErrors held before.
            modOTError.LogError(ex, Err.Number, Err.Description, True)
            moOmniVestErrorsLock.EnterWriteLock()
            Try
                sServerErrors = msOmniVestErrors & ex.Message & vbNewLine
            Finally : moOmniVestErrorsLock.ExitWriteLock()
            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The connection check runs first and may reconnect. After that, only the symbol and symbol
    ''' type are sent to the server, and exceptions become False with their message in sReason.
    ''' </summary>
    Friend Function SupportsOrder(ByVal nOrderType As IOrder.enuOrderType, ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByRef sReason As String) As Boolean
        If Not ValidateConnection(sReason) Then Return False
        Try
            If Not moStrategyRunnerAPI.SupportsSymbol(sSymbol, nSymbolType) Then
                sReason = TL("Symbol not supported by the Elite server.")
                Return False
            End If
            Return True
        Catch ex As Exception
            sReason = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts the order with the account's current equity, records whether the account holds an
    ''' active position in the symbol, and sends or queues it. An order whose account is not found
    ''' in the default broker is skipped, yet the function still returns True.
    ''' </summary>
    Friend Function SaveEliteTraderOrder(ByVal oOrder As IOrder, ByVal nStrategyID As Integer, ByVal bExecuteImediatelly As Boolean, ByVal bHistorical As Boolean, ByRef sError As String) As Boolean
        Dim oAccount As IAccount
        Dim oMsg As CEliteThreadMessage
        Dim bOpenPosition As Boolean
        Dim oPosMgr As IPositionManager
        Dim sBroker As String
        Dim oOmniVestOrder As PublisherOrder

        Try
            ' The broker name always comes from the default broker, whichever broker produced the
            ' order.
            sBroker = goBrokerManager.DefaultBroker.Broker
            With oOrder
                oAccount = goBrokerManager.DefaultBroker.AccountCollection.Account(.AccountName)
                If Not oAccount Is Nothing Then
                    bOpenPosition = goBrokerManager.DefaultBroker.OpenPositionCollection.ContainsPosition(.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
                    If bOpenPosition Then
                        oPosMgr = goBrokerManager.DefaultBroker.OpenPositionCollection.Position(.AccountName, .Symbol, .Country, .Exchange, .SymbolType)
                        ' A position entry can exist with nothing active, so bOpenPosition is True
                        ' only when NumActive is above zero.
                        bOpenPosition = oPosMgr.NumActive > 0
                    End If
                    oOmniVestOrder = CreateOmniVestOrderFromOTOrder(oOrder, sBroker, nStrategyID, oAccount.CurrentEquity)
                    oMsg = New CEliteThreadMessage(sBroker, .AccountName, nStrategyID, oOmniVestOrder, bOpenPosition, oAccount.CurrentEquity, bHistorical)
                    If bExecuteImediatelly Then
                        ' Historical sends go out without client notification and live ones with
                        ' it. When the immediate attempt returns False, the message is queued so
                        ' the worker retries it.
                        If Not ExecuteEliteMethod(oMsg, bHistorical, Not bHistorical) Then AddToEliteQueue(oMsg)
                    Else
                        AddToEliteQueue(oMsg)
                    End If
                End If
            End With
            Return True
        Catch ex As Exception
            ' After an exception execution reaches End Function without a Return, so the function
            ' yields its default value False.
            modOTError.LogError(ex, Err.Number, Err.Description, True)
        End Try
    End Function

    ''' <summary>
    ''' Same send-or-queue flow as SaveEliteTraderOrder but for a position, and it returns True even
    ''' when an exception was logged.
    ''' </summary>
    Friend Function SaveEliteTraderPosition(ByVal oPosition As IPosition, ByVal nStrategyID As Integer, ByVal bExecuteImediatelly As Boolean, ByVal bHistorical As Boolean, ByRef sError As String) As Boolean
        Dim oAccount As IAccount
        Dim oMsg As CEliteThreadMessage
        Dim sBroker As String
        Dim oOmniVestPosition As PublisherPosition

        Try
            ' A position with a zero entry price is skipped and reported as success.
            If oPosition.EntryPrice = 0 Then Return True
            sBroker = goBrokerManager.DefaultBroker.Broker
            With oPosition
                oAccount = goBrokerManager.DefaultBroker.AccountCollection.Account(.AccountName)
                If Not oAccount Is Nothing Then
                    oOmniVestPosition = CreateOmniVestPositionFromOTPosition(oPosition, sBroker, .AccountName, nStrategyID, oAccount.CurrentEquity)
                    oMsg = New CEliteThreadMessage(sBroker, .AccountName, nStrategyID, oOmniVestPosition, oAccount.CurrentEquity, bHistorical)
                    If bExecuteImediatelly Then
                        If Not ExecuteEliteMethod(oMsg, bHistorical, Not bHistorical) Then AddToEliteQueue(oMsg)
                    Else
                        AddToEliteQueue(oMsg)
                    End If
                End If
            End With
        Catch ex As Exception
            modOTError.LogError(ex, Err.Number, Err.Description, True)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Publishes an order and its position together in one server call; the account and equity come
    ''' from the position.
    ''' </summary>
    Friend Function SaveEliteTraderOrderAndPosition(ByVal oOrder As IOrder, ByVal oPosition As IPosition, ByVal nStrategyID As Integer, ByVal bExecuteImediatelly As Boolean, ByVal bHistorical As Boolean, ByRef sError As String) As Boolean
        Dim oAccount As IAccount
        Dim oMsg As CEliteThreadMessage
        Dim sBroker As String
        Dim oOmniVestOrder As PublisherOrder
        Dim oOmniVestPosition As PublisherPosition

        Try
            ' The global opt-out makes this a no-op that still reports success.
            If goGlobals.DontSendOrdersPositionsToOmniVest Then Return True
            sBroker = goBrokerManager.DefaultBroker.Broker
            With oPosition
                oAccount = goBrokerManager.DefaultBroker.AccountCollection.Account(.AccountName)
                If Not oAccount Is Nothing Then
                    oOmniVestOrder = CreateOmniVestOrderFromOTOrder(oOrder, sBroker, nStrategyID, oAccount.CurrentEquity)
                    oOmniVestPosition = CreateOmniVestPositionFromOTPosition(oPosition, sBroker, .AccountName, nStrategyID, oAccount.CurrentEquity)
                    oMsg = New CEliteThreadMessage(sBroker, .AccountName, nStrategyID, oOmniVestOrder, oOmniVestPosition, oAccount.CurrentEquity, bHistorical)
                    If bExecuteImediatelly Then
                        If Not ExecuteEliteMethod(oMsg, bHistorical, Not bHistorical) Then AddToEliteQueue(oMsg)
                    Else
                        AddToEliteQueue(oMsg)
                    End If
                End If
            End With
        Catch ex As Exception
            modOTError.LogError(ex, Err.Number, Err.Description, True)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Checks run in this order: a broker named "Paper" (case-insensitive) gives 3 even in SimMode,
    ''' then SimMode gives 4, then a PaperBased default broker gives 2, and anything else gives 1.
    ''' For example, "PAPER" with SimMode on gives 3.
    ''' </summary>
    Friend Function FundingStyle(ByVal sBroker As String) As Byte
        'enuInternal = 4,
        'enuPaper = 3,
        'enuCash = 1,
        'enuMargin = 2

        If String.Compare(sBroker, "Paper", True) = 0 Then
            Return 3 'paper
        ElseIf moOTUtility.SimMode Then
            Return 4
        ElseIf goBrokerManager.DefaultBroker.PaperBased Then
            Return 2 'margin
        Else
            Return 1 'cash
        End If
    End Function

#Region "Private Functions"
    ''' <summary>
    ''' Reloads credentials only when the user ID is empty, so a password alone is never refreshed
    ''' while a user ID is set.
    ''' </summary>
    Private Function ValidateUser(ByRef sError As String) As Boolean
        If msUserID.Length = 0 Then
            msUserID = goGlobals.goIni.LoadData("Registration", "UserID", "")
            msPassword = goGlobals.goIni.LoadData("Registration", "Password", "")
        End If
        If msUserID.Length = 0 Then
            sError = TL("Please enter your User ID and Password under the Help >> Registration menu item.")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True without connecting when the publisher flag is off. Otherwise it returns True
    ''' only if an API object is connected in the mode ServerGameMode now selects, and anything else
    ''' triggers a forced reconnect through ConnectStrategyRunner, which can show a dialog.
    ''' </summary>
    Public Function ValidateConnection(ByRef sError As String) As Boolean

        Dim enuServerMode As TELDAREL.modCommDataFeed.enuDataMode
        If goGlobals.OmniVestPublisher Then
            enuServerMode = If(goGlobals.ServerGameMode, TELDAREL.modCommDataFeed.enuDataMode.enuLocalhostMode, TELDAREL.modCommDataFeed.enuDataMode.enuLiveMode)
            If Not moStrategyRunnerAPI Is Nothing Then
                If moStrategyRunnerAPI.Connected Then
                    If moStrategyRunnerAPI.Mode = enuServerMode Then Return True
                End If
            End If
            If Not ConnectStrategyRunner(sError) Then Return False
        End If
        Return True
    End Function

#End Region

#Region "Elite Trading"

    ''' <summary>
    ''' The worker loop. It checks under a read lock, copies and clears the shared queue under the
    ''' write lock, then sends the copy outside the lock so producers are not blocked during network
    ''' calls.
    ''' </summary>
    Private Sub DoEliteTraderSend()
        Dim oMsg As CEliteThreadMessage
        Dim oQueue As Queue(Of CEliteThreadMessage)
        Do
            Try
                moEliteLock.EnterReadLock()
                Dim bHasMessages As Boolean
                Try
                    bHasMessages = moEliteQueue.Count > 0
                Finally
                    moEliteLock.ExitReadLock()
                End Try
                If bHasMessages Then
                    moEliteLock.EnterWriteLock()
                    Try
                        ' Messages enqueued between the count check and this copy are still taken,
                        ' because the copy is made from the current contents under the write lock.
                        oQueue = New Queue(Of CEliteThreadMessage)(moEliteQueue)
                        moEliteQueue.Clear()
                    Finally
                        moEliteLock.ExitWriteLock()
                    End Try
                    ' The batch runs in FIFO order and the head message is retried until it
                    ' succeeds, so a failing message holds back everything behind it. Messages
                    ' queued meanwhile wait in moEliteQueue for the next batch, and messages left
                    ' in the batch when mbExit is set are not sent.
                    Do While (mbExit = False) And (oQueue.Count > 0)
                        oMsg = oQueue.Peek
                        ' Peek followed by a conditional Dequeue is what keeps a failed message at
                        ' the head for the next attempt.
                        If ExecuteEliteMethod(oMsg, oMsg.bHistorical, Not oMsg.bHistorical) Then oQueue.Dequeue()
                        Thread.Sleep(10) 'Persist messages that need to be retried
                    Loop
                    ' Skips the idle sleep so newly queued messages are picked up right after a
                    ' batch.
                    Continue Do
                End If
                Thread.Sleep(100)
            Catch ex As Exception
                ' The exception is logged and the loop continues, so one bad pass does not end the
                ' worker.
                CLogUtils.LogIt("EliteTrader: Processing Queue Thread Exception: " & ex.Message, CLogUtils.enuLogFrequency.enuLogAlways)
            End Try
        Loop While mbExit = False

    End Sub

    ''' <summary>
    ''' Taking the write lock keeps the enqueue from interleaving with the worker's copy-and-clear.
    ''' </summary>
    Private Sub AddToEliteQueue(ByVal oMsg As CEliteThreadMessage)
        moEliteLock.EnterWriteLock()
        Try
            moEliteQueue.Enqueue(oMsg)
        Finally
            moEliteLock.ExitWriteLock()
        End Try
    End Sub

    ''' <summary>
    ''' True means the message is finished and may be dropped; False means retry. The verify branch
    ''' is the only one that connects on its own, while the save branches return False when
    ''' disconnected so the message is queued or kept.
    ''' </summary>
    Private Function ExecuteEliteMethod(ByVal oMsg As CEliteThreadMessage, ByVal bHistorical As Boolean, ByVal bNotifyClients As Boolean) As Boolean
        Dim sServerError As String = String.Empty
        Dim dStartDate As Date
        Dim dEndDate As Date

        ' A Nothing message counts as done so the worker dequeues it instead of retrying forever.
        If oMsg Is Nothing Then Return True

        ' With the publisher flag off every message is reported done, so nothing builds up in the
        ' queue.
        If Not goGlobals.OmniVestPublisher Then Return True

        Select Case oMsg.nMethod

            Case enuEliteTraderMethod.enuVerifyOpenPositions

                Dim oCheckOpenPositionsResult As StrategyRunner.CheckOpenPositionsResult

                If Not moStrategyRunnerAPI.Connected Then moStrategyRunnerAPI.Connect()

                ' The loop runs exactly once; Continue For after a failure simply ends it, so
                ' there is one attempt per call.
                For nRetryIndex As Integer = 1 To 1
                    Try

                        Dim sbErrorLog As New System.Text.StringBuilder
                        ' The check covers only this message's strategy.
                        Dim listStrategiesIds As New List(Of Integer)(New Integer() {oMsg.nStrategyID})

                        ' The result object is filled through the ByRef argument and holds the
                        ' five comparison lists read below.
                        moStrategyRunnerAPI.CheckOpenPositions(listStrategiesIds, oMsg.oOpenPositions, oMsg.oLiveOrders, oCheckOpenPositionsResult)

                        If oCheckOpenPositionsResult.OpenOnClientButNotOnServer.Count <> 0 Then
                            sbErrorLog.AppendLine("CLIENT OPEN POSITIONS THAT ARE NOT OPEN ON ELITE SERVER:")
                            For Each oPublisherPosition As PublisherPosition In oCheckOpenPositionsResult.OpenOnClientButNotOnServer
                                sbErrorLog.AppendLine(oPublisherPosition.ShortDescriptionNoStrategy())
                            Next
                        End If

                        If oCheckOpenPositionsResult.QuantityMismatch.Count <> 0 Then
                            sbErrorLog.AppendLine(String.Empty)
                            sbErrorLog.AppendLine("OPEN POSITIONS WITH QUANTITY MISMATCH:")
                            For Each oPublisherPosition As PublisherPosition In oCheckOpenPositionsResult.QuantityMismatch
                                sbErrorLog.AppendLine(oPublisherPosition.ShortDescriptionNoStrategy())
                            Next
                        End If

                        If oCheckOpenPositionsResult.OpenOnServerButNotOnClient.Count <> 0 Then
                            sbErrorLog.AppendLine(String.Empty)
                            sbErrorLog.AppendLine("SERVER OPEN POSITIONS THAT ARE NOT OPEN ON CLIENT SIDE:")
                            For Each oPublisherPosition As PublisherPosition In oCheckOpenPositionsResult.OpenOnServerButNotOnClient
                                sbErrorLog.AppendLine(oPublisherPosition.ShortDescriptionNoStrategy())
                            Next
                        End If

                        If sbErrorLog.Length() <> 0 Then
                            MessageBox.Show(sbErrorLog.ToString(), modLocalize.TL("%1/%2: ELITE Server Open Positions Mismatch", oMsg.sBroker, oMsg.sAccount), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            ' Only server-only or quantity-mismatched positions are offered for
                            ' closing; positions open only on the client are reported but left
                            ' alone.
                            If Not oCheckOpenPositionsResult.OpenOnServerButNotOnClient.Count = 0 Or Not oCheckOpenPositionsResult.QuantityMismatch.Count = 0 Then
                                Dim dlgResult As DialogResult = MessageBox.Show("Would you like to close all open positions on the Elite server that are currently not opened in your local portfolio, or for which the quantity doesn't match with the server?", modLocalize.TL("%1/%2: Close ELITE Server Open Positions", oMsg.sBroker, oMsg.sAccount), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                                If dlgResult = DialogResult.Yes Then
                                    If oCheckOpenPositionsResult.OpenOnServerButNotOnClient.Count <> 0 Then moStrategyRunnerAPI.ClosePositions(oCheckOpenPositionsResult.OpenOnServerButNotOnClient)
                                    If oCheckOpenPositionsResult.QuantityMismatch.Count <> 0 Then moStrategyRunnerAPI.ClosePositions(oCheckOpenPositionsResult.QuantityMismatch)
                                    MessageBox.Show(TL("ELITE Server Mismatch Open Positions Were Successfully Closed."), modLocalize.TL("%1/%2: ELITE Server Open Positions Closed", oMsg.sBroker, oMsg.sAccount), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            End If
                        End If

                        ' The builder is reused, so the order report below starts empty and does
                        ' not repeat the position report.
                        sbErrorLog.Clear()

                        If oCheckOpenPositionsResult.LiveOrdersOnClientButNotOnServer.Count <> 0 Then
                            sbErrorLog.AppendLine("CLIENT LIVE ORDERS THAT ARE NOT FOUND ON ELITE SERVER:")
                            For Each oPublisherOrder As PublisherOrder In oCheckOpenPositionsResult.LiveOrdersOnClientButNotOnServer
                                sbErrorLog.AppendLine(oPublisherOrder.ShortDescriptionNoStrategy())
                            Next
                        End If

                        If oCheckOpenPositionsResult.LiveOrdersOnServerButNotOnClient.Count <> 0 Then
                            sbErrorLog.AppendLine() : sbErrorLog.AppendLine("SERVER LIVE ORDERS THAT ARE NOT FOUND ON CLIENT SIDE:")
                            For Each oPublisherOrder As PublisherOrder In oCheckOpenPositionsResult.LiveOrdersOnServerButNotOnClient
                                sbErrorLog.AppendLine(oPublisherOrder.ShortDescriptionNoStrategy())
                            Next
                        End If

                        If sbErrorLog.Length() <> 0 Then
                            MessageBox.Show(sbErrorLog.ToString(), modLocalize.TL("%1/%2: ELITE Server Live Orders Mismatch", oMsg.sBroker, oMsg.sAccount), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            ' Only orders that exist on the server and not locally are offered for
                            ' cancellation; client-only orders are just reported.
                            If oCheckOpenPositionsResult.LiveOrdersOnServerButNotOnClient.Count <> 0 Then
                                Dim dlgResult As DialogResult = MessageBox.Show("Would you like to cancel all LIVE orders on Elite server that are not found in your local portfolio?", modLocalize.TL("%1/%2: Cancel ELITE Server Live Orders", oMsg.sBroker, oMsg.sAccount), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                                If dlgResult = DialogResult.Yes Then
                                    For Each oPublisherOrder As PublisherOrder In oCheckOpenPositionsResult.LiveOrdersOnServerButNotOnClient
                                        ' Each order is re-published with a cancelled event, with
                                        ' the same argument order as the save path: not
                                        ' historical, notify clients.
                                        oPublisherOrder.Event = IOrder.enuOrderEvent.enuCancelled
                                        moStrategyRunnerAPI.PublishOrder(oPublisherOrder, False, True)
                                    Next
                                    MessageBox.Show(TL("ELITE Server mismatch live orders successfully canceled."), modLocalize.TL("%1/%2: ELITE Server Orders Canceled", oMsg.sBroker, oMsg.sAccount), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            End If
                        End If

                        sServerError = String.Empty
                        modOTError.Log("######################### Open positions successfully verified with the Elite server.")
                    Catch ex As Exception
                        sServerError = ex.Message
                        CLogUtils.LogIt(String.Format("{0}/{1} (Trial={2}): Failed to verify the open positions with the Elite server, Error: {3})", oMsg.sBroker, oMsg.sAccount, nRetryIndex, ex.ToString()), CLogUtils.enuLogFrequency.enuLogAlways)
                        Continue For
                    End Try
                    Exit For
                Next
                ' The failure is appended with a "VERIFY OPEN POSITIONS" prefix, and False is
                ' returned to the caller.
                If Not sServerError = String.Empty Then
                    moOmniVestErrorsLock.EnterWriteLock()
                    Try : msOmniVestErrors = msOmniVestErrors & "VERIFY OPEN POSITIONS : " & sServerError & vbNewLine
                    Finally : moOmniVestErrorsLock.ExitWriteLock() : End Try
                    Return False
                End If

            Case enuEliteTraderMethod.enuSaveOrder

                With oMsg.oOrder

                    ' Historical rejected orders are logged and treated as done, so they are never
                    ' sent and never retried.
                    If bHistorical And .Event = IOrder.enuOrderEvent.enuRejected Then
                        CLogUtils.LogIt(String.Format("{0}, {1}: Failed to save OmniVest order (System Id: {2}, Order Number: {3}, Quantity: {4}, Order Event: {5}, Order Type: {6}, Order TIF: {7}, Error: {8})", .Symbol.Symbol, .Symbol.Exchange, .StrategyId, "n/a", .Quantity, COrderUtils.OrderEventToString(.Event), COrderUtils.OrderTypeToString(.Type), COrderUtils.OrderTIFToString(.TIF), "Rejected historical orders are being nfiltered out."), CLogUtils.enuLogFrequency.enuLogAlways)
                        Return True
                    End If

                    ' Returning False here keeps a queued order for retry. On the immediate
                    ' path the caller then queues the order.
                    If Not moStrategyRunnerAPI.Connected Then
                        Return False
                    End If

                    ' A single attempt, as in the verify branch; retries come only from the worker
                    ' re-running the queued message.
                    For nRetryIndex As Integer = 1 To 1
                        Try
                            moStrategyRunnerAPI.PublishOrder(oMsg.oOrder, bHistorical, bNotifyClients)
                            sServerError = String.Empty
                            modOTError.Log("######################### {0},{1},{2},{3},{4},{5},{6},{7}: Order successfully sent to OmniVest server.", .Symbol, oMsg.oOrder.StrategyId, oMsg.oOrder.Date, oMsg.oOrder.Action, oMsg.oOrder.Type, oMsg.oOrder.Event, oMsg.oOrder.ExecutionDate, oMsg.oOrder.Quantity)
                        Catch ex As Exception
                            sServerError = ex.Message
                            CLogUtils.LogIt(String.Format("{0}, {1} (Trial={9}): Failed to save OmniVest order (Account Name: {2}, Order Number: {3}, Quantity: {4}, Order Event: {5}, Order Type: {6}, Order TIF: {7}, Error: {8})", .Symbol, .Symbol.Exchange, oMsg.sAccount, "N/A", .Quantity, COrderUtils.OrderEventToString(.Event), oMsg.oOrder.Type, COrderUtils.OrderTIFToString(oMsg.oOrder.TIF), ex.ToString(), nRetryIndex), CLogUtils.enuLogFrequency.enuLogAlways)
                            Continue For
                        End Try
                        Exit For
                    Next

                    ' Each failed attempt appends a line, so a message the worker retries every
                    ' few milliseconds adds one line per try.
                    If Not sServerError = String.Empty Then
                        moOmniVestErrorsLock.EnterWriteLock()
                        Try : msOmniVestErrors = msOmniVestErrors & "ORDER " & oMsg.oOrder.ShortDescription & ": " & sServerError & vbNewLine
                        Finally : moOmniVestErrorsLock.ExitWriteLock() : End Try
                        Return False
                    End If
                End With

            Case enuEliteTraderMethod.enuSavePosition

                With oMsg.oPosition
                    dStartDate = CUtility.UniversalTime(.EntryDate)
                    dEndDate = CUtility.UniversalTime(.ExitDate)
                    dEndDate = IIf(dEndDate < dStartDate, #1/1/1970#, dEndDate)
                    ' Disconnected means False, which queues or keeps the position for the worker.
                    If Not moStrategyRunnerAPI.Connected Then
                        Return False
                    End If
                    For nRetryIndex As Integer = 1 To 1
                        Try
                            moStrategyRunnerAPI.PublishPosition(oMsg.oPosition, bHistorical, bNotifyClients)
                            sServerError = String.Empty
                            modOTError.Log("######################### {0},{1},{2},{3},{4},{5}: Position successfully sent to OmniVest server.", .Symbol, oMsg.sAccount, .EntryDate, .ExitDate, .Quantity, .CloseableQuantity)
                        Catch ex As Exception
                            sServerError = ex.Message
                            CLogUtils.LogIt(String.Format("{0}, {1} (Trial={5}): Failed to save OmniVest position (Account Name: {2}, Quantity: {3}, Error: {4})", .Symbol.Symbol, .Symbol.Exchange, oMsg.sAccount, .CloseableQuantity, ex.ToString(), nRetryIndex), CLogUtils.enuLogFrequency.enuLogAlways)
                            Continue For
                        End Try
                        Exit For
                    Next

                    If Not sServerError = String.Empty Then
                        moOmniVestErrorsLock.EnterWriteLock()
                        Try : msOmniVestErrors = msOmniVestErrors & "POSITION " & oMsg.oPosition.ShortDescription & ": " & sServerError & vbNewLine
                        Finally : moOmniVestErrorsLock.ExitWriteLock() : End Try
                        Return False
                    End If
                End With

            Case enuEliteTraderMethod.enuSaveOrderAndPosition

                With oMsg.oPosition
                    If Not moStrategyRunnerAPI.Connected Then
                        Return False
                    End If
                    For nRetryIndex As Integer = 1 To 1
                        Try
                            moStrategyRunnerAPI.PublishOrderAndPosition(oMsg.oOrder, oMsg.oPosition, bHistorical, bNotifyClients)
                            sServerError = String.Empty
                            modOTError.Log("######################### Order={0}, Position={1}: Order and Position successfully sent to OmniVest server.", oMsg.oOrder.ShortDescription(oMsg.sAccount), oMsg.oPosition.ShortDescription(oMsg.sAccount))
                        Catch ex As Exception
                            sServerError = ex.Message
                            CLogUtils.LogIt(String.Format("ORDER {0}, POSITION {1} (Trial={2}): Failed to send the OmniVest order and position, Error: {3}", oMsg.oOrder.ShortDescription(oMsg.sAccount), oMsg.oPosition.ShortDescription(oMsg.sAccount), nRetryIndex, ex.ToString()), CLogUtils.enuLogFrequency.enuLogAlways)
                            Continue For
                        End Try
                        Exit For
                    Next

                    ' The stored line names both the order and the position so the combined
                    ' failure can be traced.
                    If Not sServerError = String.Empty Then
                        moOmniVestErrorsLock.EnterWriteLock()
                        Try : msOmniVestErrors = msOmniVestErrors & "ORDER " & oMsg.oOrder.ShortDescription & ", POSITION " & oMsg.oPosition.ShortDescription & ": " & sServerError & vbNewLine
                        Finally : moOmniVestErrorsLock.ExitWriteLock() : End Try
                        Return False
                    End If
                End With

        End Select

        ' Reached after a successful send or when nMethod matches no branch.
        Return True

    End Function

    ''' <summary>
    ''' Builds the server position from the broker position, using the account's trade plan base
    ''' (empty when there is no plan) and UTC entry and exit dates.
    ''' </summary>
    Friend Function CreateOmniVestPositionFromOTPosition(ByVal oOTPosition As IPosition, ByVal sBroker As String, ByVal sAccount As String, ByVal nStrategyId As Integer, ByVal dCurrentEquity As Double) As PublisherPosition
        Dim sTradePlanBase As String
        Dim oPosition As PublisherPosition
        Dim dStartDate As Date
        Dim dEndDate As Date
        Dim oTradePlan As ITradePlan

        With oOTPosition
            oTradePlan = goBrokerManager.TradePlanManager.TradePlan(sAccount, .Symbol, .Country, .Exchange, .SymbolType)
            If oTradePlan Is Nothing Then
                sTradePlanBase = String.Empty
            Else
                sTradePlanBase = oTradePlan.TradePlanBase
            End If

            dStartDate = CUtility.UniversalTime(oOTPosition.EntryDate)
            dEndDate = CUtility.UniversalTime(oOTPosition.ExitDate)
            ' An exit earlier than the entry is replaced by 1/1/1970, which marks the position as
            ' still open for the quantity choice below.
            dEndDate = IIf(dEndDate < dStartDate, #1/1/1970#, dEndDate)

            oPosition = New PublisherPosition(nStrategyId, sAccount, sTradePlanBase, New TELDAREL.SymbolInfo(.Symbol, .Country, .Exchange, .SymbolType))
            oPosition.EntryDate = dStartDate
            oPosition.EntryPrice = CDec(.EntryPrice)
            oPosition.ExitDate = dEndDate
            oPosition.ExitPrice = CDec(.ExitPrice)
            oPosition.Equity = CDec(dCurrentEquity)
            ' Open positions report pending buy plus pending sell quantity; closed ones report the
            ' largest running quantity from DetermineMaxQuantity.
            If dEndDate = #1/1/1970# Then
                oPosition.Quantity = .PendingBuyQuantity + .PendingSellQuantity
            Else
                oPosition.Quantity = DetermineMaxQuantity(oOTPosition)
            End If
            oPosition.FundingStyle = FundingStyle(sBroker)
            oPosition.CloseableQuantity = .CloseableQuantity
            oPosition.CurrentPL = CDec(.CurrentPL)
            oPosition.RealizedPL = CDec(.RealizedPL)
            oPosition.LastPrice = CDec(.LastPrice)
            oPosition.StrategyId = nStrategyId

            ' The percentages are set only for positive equity, so the zero-equity snapshot sent
            ' by Connect leaves them at their defaults. For example, quantity 100 at last price 50
            ' with equity 20000 gives 5000 / 20000 = 0.25.
            If dCurrentEquity > 0 Then
                oPosition.QuantityPerc = System.Math.Abs(oPosition.Quantity * .LastPrice) / dCurrentEquity
                oPosition.CloseableQuantityPerc = System.Math.Abs(.CloseableQuantity * .LastPrice) / dCurrentEquity
            End If
        End With

        Return oPosition

    End Function

    ''' <summary>
    ''' Maps broker order fields onto a new PublisherOrder with UTC dates, funding style, strategy
    ''' ID, equity share and an index that separates closing orders from the rest.
    ''' </summary>
    Friend Function CreateOmniVestOrderFromOTOrder(ByVal oOTOrder As IOrder, ByVal sBroker As String, ByVal nStrategyId As Integer, ByVal dCurrentEquity As Double) As PublisherOrder
        Dim oOmniVestOrder As PublisherOrder

        ' The parameter is overwritten with the default broker's name, so FundingStyle always sees
        ' that broker whatever the caller passed.
        sBroker = goBrokerManager.DefaultBroker.Broker

        With oOTOrder
            oOmniVestOrder = New PublisherOrder
            oOmniVestOrder.Symbol = New TELDAREL.SymbolInfo(.Symbol, .Country, .Exchange, .SymbolType)
            oOmniVestOrder.Date = CUtility.UniversalTime(oOTOrder.OrderDate)
            oOmniVestOrder.Action = .OrderAction
            oOmniVestOrder.Type = .OrderType
            oOmniVestOrder.Quantity = .Quantity
            oOmniVestOrder.TIF = .TimeInForce
            oOmniVestOrder.LimitPrice = CDec(.LimitPrice)
            oOmniVestOrder.StopPrice = CDec(.StopPrice)
            ' Date.MinValue means no execution, and then ExecutionDate keeps the PublisherOrder
            ' default.
            If .ExecutionDate <> Date.MinValue Then
                oOmniVestOrder.ExecutionDate = CUtility.UniversalTime(oOTOrder.ExecutionDate)
            End If
            oOmniVestOrder.ExecutionPrice = CDec(.ExecutionPrice)
            oOmniVestOrder.Event = .OrderEvent
            oOmniVestOrder.FundingStyle = FundingStyle(sBroker)
            oOmniVestOrder.StrategyId = nStrategyId
            oOmniVestOrder.Equity = CDec(dCurrentEquity)
            ' For example, 200 shares at last price 25 with equity 10000 give 5000 / 10000 = 0.5;
            ' with zero equity QuantityPerc stays unset.
            If oOmniVestOrder.Equity > 0 Then
                oOmniVestOrder.QuantityPerc = (System.Math.Abs(.Quantity * .LastPrice) / dCurrentEquity)
            End If
            oOmniVestOrder.LastPrice = CDec(.LastPrice)
            ' BuyToClose and SellToClose get index 0 and every other action gets 1.
            If .OrderAction = IOrder.enuOrderAction.enuBuyToClose OrElse .OrderAction = IOrder.enuOrderAction.enuSellToClose Then
                oOmniVestOrder.Index = 0
            Else
                oOmniVestOrder.Index = 1
            End If
        End With

        Return oOmniVestOrder

    End Function

    ''' <summary>
    ''' Keeps a running sum of transaction quantities and returns the signed total with the largest
    ''' absolute value seen before the sum first returns to zero. For example, +100, +50, -150 gives
    ''' running totals 100, 150, 0 and returns 150, while -100, -100, +200 returns -200. No
    ''' transactions give 0.
    ''' </summary>
    Private Function DetermineMaxQuantity(ByVal oPosition As IPosition) As Single
        Dim nMaxQuantity As Single
        Dim nQuantityTotal As Single

        For nIndex As Integer = 0 To oPosition.NumTransactions - 1
            nQuantityTotal = nQuantityTotal + oPosition.Transactions(nIndex).fQuantity
            ' The strict comparison keeps the first of two totals with equal size.
            If Math.Abs(nQuantityTotal) > Math.Abs(nMaxQuantity) Then nMaxQuantity = nQuantityTotal
            If nQuantityTotal = 0 Then Exit For
        Next nIndex

        Return nMaxQuantity

    End Function

#End Region

#Region "enuSystemId Manager"

    ''' <summary>
    ''' Sets mbExit, waits up to 10 seconds for the worker to finish its current message, and aborts
    ''' it after that. Disconnecting comes last so a send that ends normally is not cut off;
    ''' messages still queued are not sent.
    ''' </summary>
    Public Sub Shutdown()
        mbExit = True
        Try
            If moThreadElite IsNot Nothing Then
                If moThreadElite.Join(10000) = False Then
                    moThreadElite.Abort()
                End If
                moThreadElite = Nothing
            End If
        Catch ex As Exception
            modOTError.Log("Failed to close Elite Trader thread: {0}", ex.Message)
        End Try
        DisconnectStrategyRunner()
    End Sub

#End Region

#Region "Helpers"
    ''' <summary>
    ''' Selects the ExecuteEliteMethod branch; each CEliteThreadMessage constructor sets exactly one
    ''' of these.
    ''' </summary>
    Friend Enum enuEliteTraderMethod
        enuVerifyOpenPositions = 0
        enuSaveOrder
        enuSavePosition
        enuSaveOrderAndPosition
    End Enum

    ''' <summary>
    ''' One queued or immediate send. Which fields are filled depends on nMethod: an order, a
    ''' position, both, or the two lists used for verification.
    ''' </summary>
    Private Class CEliteThreadMessage
        Friend nMethod As enuEliteTraderMethod
        Friend sBroker As String
        Friend sAccount As String
        Friend nStrategyID As Integer
        Friend oOrder As PublisherOrder
        Friend bOpenPosition As Boolean
        Friend dCurrentEquity As Double
        Friend oPosition As PublisherPosition
        Friend oOpenPositions As List(Of PublisherPosition)
        Friend oLiveOrders As List(Of PublisherOrder)
        Friend bHistorical As Boolean

        ''' <summary>
        ''' The order-only overload, told apart from the others by its PublisherOrder argument
        ''' followed by a Boolean.
        ''' </summary>
        Friend Sub New(ByVal sBroker As String, ByVal sAccount As String, ByVal nStrategyID As Integer, ByVal oOrder As PublisherOrder, ByVal bOpenPosition As Boolean, ByVal dCurrentEquity As Double, ByVal bHistorical As Boolean)
            Me.nMethod = enuEliteTraderMethod.enuSaveOrder
            Me.sBroker = sBroker
            Me.sAccount = sAccount
            Me.nStrategyID = nStrategyID
            Me.oOrder = oOrder
            Me.bOpenPosition = bOpenPosition
            Me.dCurrentEquity = dCurrentEquity
            Me.bHistorical = bHistorical
        End Sub

        ''' <summary>
        ''' The position-only overload; oOrder stays Nothing.
        ''' </summary>
        Friend Sub New(ByVal sBroker As String, ByVal sAccount As String, ByVal nStrategyID As Integer, ByVal oPosition As PublisherPosition, ByVal dCurrentEquity As Double, ByVal bHistorical As Boolean)
            Me.nMethod = enuEliteTraderMethod.enuSavePosition
            Me.sBroker = sBroker
            Me.sAccount = sAccount
            Me.nStrategyID = nStrategyID
            Me.oPosition = oPosition
            Me.dCurrentEquity = dCurrentEquity
            Me.bHistorical = bHistorical
        End Sub

        ''' <summary>
        ''' The order-and-position overload used by SaveEliteTraderOrderAndPosition.
        ''' </summary>
        Friend Sub New(ByVal sBroker As String, ByVal sAccount As String, ByVal nStrategyID As Integer, ByVal oOrder As PublisherOrder, ByVal oPosition As PublisherPosition, ByVal dCurrentEquity As Double, ByVal bHistorical As Boolean)
            Me.nMethod = enuEliteTraderMethod.enuSaveOrderAndPosition
            Me.sBroker = sBroker
            Me.sAccount = sAccount
            Me.nStrategyID = nStrategyID
            Me.oPosition = oPosition
            Me.oOrder = oOrder
            Me.dCurrentEquity = dCurrentEquity
            Me.bHistorical = bHistorical
        End Sub

        ''' <summary>
        ''' The verify overload leaves bHistorical False, so the worker would pass notify True; the
        ''' verify branch ignores both flags anyway.
        ''' </summary>
        Friend Sub New(ByVal sBroker As String, ByVal sAccount As String, ByVal nStrategyID As Integer, ByVal oListOpenPositions As List(Of PublisherPosition), ByVal oListLiveOrders As List(Of PublisherOrder))
            nMethod = enuEliteTraderMethod.enuVerifyOpenPositions
            Me.sBroker = sBroker
            Me.sAccount = sAccount
            Me.nStrategyID = nStrategyID
            Me.oOpenPositions = oListOpenPositions
            Me.oLiveOrders = oListLiveOrders
        End Sub
    End Class
#End Region

End Class
