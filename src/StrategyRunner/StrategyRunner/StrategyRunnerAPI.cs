/*
 * Client side of a duplex WCF net.tcp connection to a strategy distribution server. It logs in
 * through a gateway to learn server addresses, creates a channel to the first usable host and logs
 * in, then exposes publish, query and subscription calls over that channel. Connect runs the
 * gateway lookup, channel creation and login on a worker thread, then starts a keep-alive thread.
 * That thread pings every five seconds and, when the channel is lost, reports the disconnection
 * and reconnects after a random pause. Server callbacks arrive on WCF threads and are marshalled
 * to the thread that called Initialize through a hidden UserControl, then update the cached
 * account and strategy lists and raise the public events. Initialize must run before Connect, and
 * every wait in the class also listens to the terminate event that Connect creates, so stopping
 * the keep-alive thread also cuts short any pending wait.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Threading;
using System.ServiceModel;
using System.ServiceModel.Description;
using System.IO;
using System.Security.Cryptography;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using System.Collections;
using System.Net;
using System.Runtime.InteropServices;
using DravoNo;
using TELDAREL;
using VTUtility100;
using ICSharpCode.SharpZipLib.Zip;

namespace StrategyRunner
{
	/// <summary>
	/// Exposed to COM under a fixed GUID and ProgId, so COM clients find the class by these values;
	/// changing either attribute breaks existing registrations.
	/// </summary>
	[Guid("1E033B58-66BC-4FEB-8681-123F3F62DFF3")]
	[ProgId("OTStrategyRunnerAPI2014.StrategyRunnerAPI")]
	public class StrategyRunnerAPI : IDisposable, IStrategyRunnerServerCallback
    {
        #region Events
        /// <summary>
        /// Public events for hosts. Each is raised only from the Handle* methods below, which the
        /// callback members queue onto the thread that owns m_threadSync when a call arrives from
        /// another thread, so subscribers run on that thread.
        /// </summary>
        public event DisconnectedDelegate UserDisconnectedEvent = null;

        public event ConnectedDelegate UserConnectedEvent = null;

        public event DataFieldsChangedDelegate DataFieldsChangedEvent = null;

        public event AccountUpdatedDelegate AccountUpdatedEvent = null;

        public event StrategyStatusChangedDelegate StrategyStatusChangedEvent = null;

        public event StrategyUpdatedDelegate StrategyUpdatedEvent = null;

        public event StrategyAddedDelegate StrategyAddedEvent = null;

        public event StrategyRemovedDelegate StrategyRemovedEvent = null;

        /// <summary>
        /// Cached delegates pointing at the Handle* methods, created in Initialize and passed to
        /// BeginInvoke by the callback members; they stay null until Initialize runs.
        /// </summary>
        protected DisconnectedDelegate m_delegateDisconnected = null;

        protected ConnectedDelegate m_delegateConnected = null;

        protected DataFieldsChangedDelegate m_delegateDataFieldsChanged = null;

        protected AccountUpdatedDelegate m_delegateAccountUpdated = null;

        protected StrategyStatusChangedDelegate m_delegateStrategyStatusChanged = null;

        protected StrategyUpdatedDelegate m_delegateStrategyUpdated = null;

        protected StrategyAddedDelegate m_delegateStrategyAdded = null;

        protected StrategyRemovedDelegate m_delegateStrategyRemoved = null;
        #endregion

        /// <summary>
        /// True after a successful login or a UserConnected callback. It is cleared by Disconnect,
        /// AbortConnection, the Disconnected callback and the keep-alive thread when it detects a
        /// lost channel. CheckConnection rejects calls while it is false.
        /// </summary>
        protected bool mbConnected;
        /// <summary>
        /// Hidden control whose window handle ties callback marshalling to the thread that called
        /// Initialize; BeginInvoke on it queues the Handle* methods onto that thread's message
        /// loop.
        /// </summary>
        protected UserControl m_threadSync;
        /// <summary>
        /// Current channel, replaced by ConnectStrategyRunner and set to null by CloseProxy,
        /// AbortConnection and Disconnect. Methods that read moProxy.Server without CheckConnection
        /// throw while it is null, and their outer handlers log and swallow that.
        /// </summary>
        private StrategyRunnerServerChannel moProxy;
        /// <summary>
        /// Wait limit for server calls and for connecting: 30 seconds from the constructor,
        /// replaced by the seconds passed to Initialize. Connecting allows 2.2 times this value.
        /// </summary>
        private TimeSpan m_timeout;
        private string m_productName;
        private string m_productVersion;
        /// <summary>
        /// Host:port strings tried in order by ConnectStrategyRunner; rebuilt on every gateway
        /// connect, with a forced server first.
        /// </summary>
        private List<string> m_listServers;
        private TELDAREL.modCommDataFeed.enuDataMode m_dataMode;
        private string m_user;
        private string m_password;
        private int m_customerNumber;
        /// <summary>
        /// Pause between client heartbeats in KeepAliveThread; the terminate event can end it
        /// early.
        /// </summary>
        private TimeSpan KEEP_ALIVE_INTERVAL = TimeSpan.FromSeconds(5);
        /// <summary>
        /// Evaluated once per process by probing for the Mono runtime type; CloseProxy uses it to
        /// choose Abort over Close.
        /// </summary>
        private static readonly bool RUNNING_ON_MONO = Type.GetType("Mono.Runtime") != null;
        /// <summary>
        /// Filled from the LoginResult and null until the first successful login; the lookups and
        /// the Strategies property read m_accounts directly.
        /// </summary>
        public List<StrategyInfo> m_strategiesSubscribed;
        public List<StrategyInfo> m_strategiesOwned;
        public List<AccountInfo> m_accounts;
        /// <summary>
        /// Customer number returned by the login call and sent as UserId when uploading strategy
        /// files; CustomerNumber reports the separate value taken from the gateway login.
        /// </summary>
        public int m_custNum;
        /// <summary>
        /// Set by the channel Closed and Faulted handlers and cleared after each successful
        /// ConnectInternal. The keep-alive thread treats either flag as a lost connection, in
        /// addition to checking the proxy state.
        /// </summary>
        private bool mbChannelFaulted;
        private bool mbChannelClosed;
        /// <summary>
        /// Exception captured by ConnectThread on its worker thread and rethrown by ConnectInternal
        /// on the calling thread once the worker signals completion.
        /// </summary>
        private Exception m_connectException;
        /// <summary>
        /// Set by Disconnect and cleared by Connect; the keep-alive loop and TryReconnect stop as
        /// soon as they see it.
        /// </summary>
        private bool m_closing;
        private Thread moKeepAliveThread;
        /// <summary>
        /// Guards creation and teardown of moKeepAliveThread. It allows no recursion, so
        /// StopKeepAliveThread must not be called while the write lock is already held; Connect
        /// therefore stops the old thread before taking the lock.
        /// </summary>
        private ReaderWriterLockSlim moKeepAliveThreadLock;
        /// <summary>
        /// Manual-reset event created by Connect and signalled by StopKeepAliveThread. The
        /// keep-alive sleep, WaitForCompletion and WaitConnect all watch it, so signalling it ends
        /// all of them at once.
        /// </summary>
        private ManualResetEvent moEventTerminate;
        /// <summary>
        /// Time of the last server callback that counts as activity, including heartbeats;
        /// DateTime.MinValue until the first one arrives.
        /// </summary>
        protected DateTime m_lastConnectionActivityTime = DateTime.MinValue;
        /// <summary>
        /// Host:port of the channel created last, used only in the connect timing log.
        /// </summary>
        private string m_connectedServer = string.Empty;


        #region Constructor and Dispose

        /// <summary>
        /// Only sets the default timeout and creates the keep-alive lock; credentials, delegates
        /// and the sync control exist only after Initialize.
        /// </summary>
        public StrategyRunnerAPI()
        {
            try
            {
                // Set default values
                m_timeout = TimeSpan.FromSeconds(30);

                // Create the ReaderWriterLock for the KeepAliveThread object including the deadlock detection feature
                moKeepAliveThreadLock = new ReaderWriterLockSlim(LockRecursionPolicy.NoRecursion);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Stores credentials, product identity, timeout in seconds and data mode for later
        /// connects, builds the marshalling delegates and creates the sync control. It must run
        /// before Connect, on the thread that should receive events, because the callback members
        /// dereference m_threadSync. Any exception is logged and swallowed.
        /// </summary>
        public void Initialize(string user, string password, string productName, string productVersion, int timeout, TELDAREL.modCommDataFeed.enuDataMode dataMode, string settings)
        {
            try
            {
                // Prepares the gateway module before any CGatewayConn is created in
                // ConnectGateway.
                TELDAREL.modGatewayMain.Initialize();

                m_user = user;
                m_password = password;
                m_productName = productName;
                m_productVersion = productVersion;
                // Example: a timeout of 20 gives a 20 second wait for server calls and a 44 second
                // wait for connecting (20 × 2.2).
                m_timeout = TimeSpan.FromSeconds(timeout);
                m_dataMode = dataMode;

                // Init delegates
                m_delegateDisconnected = new DisconnectedDelegate(HandleDisconnected);
                m_delegateConnected = new ConnectedDelegate(HandleConnected);
                m_delegateDataFieldsChanged = new DataFieldsChangedDelegate(HandleDataFieldsChanged);
                m_delegateAccountUpdated = new AccountUpdatedDelegate(HandleAccountUpdated);
                m_delegateStrategyStatusChanged = new StrategyStatusChangedDelegate(HandleStrategyStatusChanged);
                m_delegateStrategyUpdated = new StrategyUpdatedDelegate(HandleStrategyUpdated);
                m_delegateStrategyAdded = new StrategyAddedDelegate(HandleStrategyAdded);
                m_delegateStrategyRemoved = new StrategyRemovedDelegate(HandleStrategyRemoved);

                // To handle delegates sinking calls in a thread safe way
                m_threadSync = new UserControl();
                // Reading Handle forces the window handle to be created on this thread. Without a
                // handle, InvokeRequired reports false and BeginInvoke cannot be used, so
                // callbacks would run directly on the WCF thread.
                IntPtr handle = m_threadSync.Handle;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Dispose resources
        /// </summary>
        public void Dispose()
        {
            try
            {
                // AbortConnection stops the keep-alive thread and closes or aborts the channel
                // without sending Logout.
                AbortConnection();

                // Dropping the reference lets a later Connect create a fresh event.
                moEventTerminate = null;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }
        #endregion

        #region Properties

        public bool DebugMode { get; set; }
        public bool QAMode { get; set; }
        public string QAServer { get; set; }

        /// <summary>
        /// GW Data Mode
        /// </summary>
        public modCommDataFeed.enuDataMode Mode
        {
            get { return m_dataMode; }
        }

        /// <summary>
        /// Whether API is connected to the online account or not.
        /// </summary>
        public bool Connected
        {
            get { return mbConnected; }
        }

        /// <summary>
        /// Reference to server to invoke remote methods
        /// </summary>
        public IStrategyRunnerServer Server
        {
            // Throws NullReferenceException when no channel exists, for example before Connect or
            // after Disconnect.
            get { return moProxy.Server; }
        }

        /// <summary>
        /// Logging in user's customer numner
        /// </summary>
        public int CustomerNumber
        {
            // Set from the gateway login in ConnectGateway, not from the StrategyRunner login;
            // compare m_custNum.
            get { return m_customerNumber; }
        }

        /// <summary>
        /// List of strategies subscribed
        /// </summary>
        public IList<StrategyInfo> StrategiesSubscribed
        {
            get { return m_strategiesSubscribed; }
        }

        /// <summary>
        /// List of strategies owned
        /// </summary>
        public IList<StrategyInfo> StrategiesOwned
        {
            get { return m_strategiesOwned; }
        }

        /// <summary>
        /// List of accounts
        /// </summary>
        public IList<AccountInfo> Accounts
        {
            get { return m_accounts; }
        }

        /// <summary>
        /// List of all strategies (owned and subscribed) by user
        /// </summary>
        public IList<StrategyInfo> Strategies
        {
            get 
            {
                // Builds a new list on each read by flattening every account's Strategies in
                // account order; m_strategiesSubscribed and m_strategiesOwned are not consulted.
                // Reading it before a login has filled m_accounts throws.
                List<StrategyInfo> listStrategies = new List<StrategyInfo>();

                // Add strategies from accounts list (owned)
                foreach( var account in m_accounts )
                    foreach( var strategy in account.Strategies )
                        listStrategies.Add( strategy );
                    
                return listStrategies; 
            }
        }

        /// <summary>
        /// Last time that different kind of connection activity happened such as updates from server.
        /// </summary>
        public DateTime LastConnectionActivityTime
        {
            // Updated by HeartBeat and by the data and strategy callbacks, but not by
            // UserConnected, Disconnected or progress callbacks.
            get { return m_lastConnectionActivityTime; }
        }
        #endregion

        #region Static Members
        /// <summary>
        /// Returns if exception is a communication error type
        /// </summary>
        /// <param name="exception"></param>
        /// <returns></returns>
        public static bool IsCommunicationException(Exception exception)
        {
            // Matches on exact runtime type. Derived types such as FaultException<T> therefore
            // count only if CNSException.IsNSError recognises them, and EndpointNotFoundException
            // is listed even though it derives from CommunicationException. Any error while
            // testing yields false.
            try
            {
                enuNSError eNSError = 0;

                if ( CNSException.IsNSError(exception, ref eNSError) ||
                     exception.GetType() == typeof(System.ServiceModel.FaultException) ||
                     exception.GetType() == typeof(System.ServiceModel.CommunicationException) ||
                     exception.GetType() == typeof(System.TimeoutException) ||
                     exception.GetType() == typeof(System.ServiceModel.EndpointNotFoundException) ||
                     exception.GetType() == typeof(System.Net.Sockets.SocketException) ||
                     exception.GetType() == typeof(ForcedUpgradeException)
                   )
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Returns if exception is a bad credentials error
        /// </summary>
        /// <param name="exception"></param>
        /// <returns></returns>
        public static bool IsBadCredentialsException(Exception exception)
        {
            // First checks the error code for the four credential and account errors, then falls
            // back to a keyword test on the upper-cased message. Example: "Invalid password"
            // becomes "INVALID PASSWORD", contains PASSWORD and returns true. A null exception
            // throws inside the try and yields false.
            try
            {
                enuNSError eNSError = 0;

                string sException = exception.Message.ToUpper();

                if (CNSException.IsNSError(exception, ref eNSError))
                {
                    if ( eNSError == enuNSError.OND_USER_OR_PASS_NOT_FOUND ||
                         eNSError == enuNSError.OND_ACCOUNT_INVALID ||
                         eNSError == enuNSError.OND_USER_OR_PASS_INVALID ||
                         eNSError == enuNSError.OND_NO_ACCOUNTS_ALLOWED
                       )
                        return true;
                }

                // Plain substring test, so any message that mentions a user, password, account or
                // entitlement counts as bad credentials.
                if (sException.Contains("USER") || sException.Contains("PASSWORD") || sException.Contains("ACCOUNT") || sException.Contains("ENTITL"))
                    return true;
                
                return false;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
                return false;
            }
        }
        #endregion

        #region Client Public Methods
        /// <summary>
        /// Starts a full connection. Any previous keep-alive thread is stopped and the terminate
        /// event is replaced by an unsignalled one. ConnectInternal then looks up servers, creates
        /// the channel and logs in, and only on success is a new keep-alive thread started.
        /// Exceptions from ConnectInternal propagate and leave no keep-alive thread running.
        /// </summary>
        public void Connect()
        {
            // Cleared first so the new keep-alive thread and any TryReconnect may run again after
            // an earlier Disconnect.
            m_closing = false;

            // Signals the old event so the old thread exits; done before taking the write lock
            // below because the lock does not allow recursion.
            StopKeepAliveThread();

            if (moEventTerminate != null)
                moEventTerminate.Close();

            // Must start unsignalled. The old event stays set after StopKeepAliveThread, and
            // reusing it would make every wait return immediately.
            moEventTerminate = new ManualResetEvent(false);

            Stopwatch stopwatch = new Stopwatch();
            stopwatch.Start();

            ConnectInternal(false);

            stopwatch.Stop();
            modOTError.Log("StrategyRunner: The entire connect and login process to {0} took {1}", m_connectedServer, stopwatch.Elapsed);

            // start thread to send heart beats
            moKeepAliveThreadLock.EnterWriteLock();
            try
            {
                moKeepAliveThread = new Thread(new ParameterizedThreadStart(KeepAliveThread));
                // Started under the write lock so StopKeepAliveThread cannot observe a
                // half-assigned thread field.
                moKeepAliveThread.Start();
            }
            finally
            {
                moKeepAliveThreadLock.ExitWriteLock();
            }
        }

        /// <summary>
        /// Deliberate shutdown: m_closing stops reconnection attempts, the keep-alive thread is
        /// stopped, then Logout is sent and the channel closed. If anything throws, the failure is
        /// logged and the channel is aborted, and no exception reaches the caller.
        /// </summary>
        public void Disconnect()
        {
            try
            {
                m_closing = true;

                // stop thread to send heart beats
                StopKeepAliveThread();

                // if communication error we're gonna abort proxy
                if (moProxy != null)
                {
                    // Logout goes before CloseProxy, which sends its own Disconnect call only
                    // while the channel is still Opened.
                    moProxy.Server.Logout();
                    CloseProxy();
                }
            }
            catch (Exception ex)
            {
                // Communication errors are expected when the server is already gone, so they get a
                // short log line instead of a full exception log.
                if (IsCommunicationException(ex))
                    modOTError.Log("Disconnect failed (communication exception): " + ex.Message);
                else
                    modOTError.LogException(ex, false);

                // at least we want to abort the communication channel
                try
                {
                    if (moProxy != null)
                    {
                        moProxy.Abort();
                        moProxy = null;
                    }
                }
                catch (Exception ex2)
                {
                    modOTError.Log("Proxy abort failed: " + ex2.Message);
                }
            }

            // Set even when logout or close failed, so Connected reports false after Disconnect.
            mbConnected = false;
        }

        /// <summary>
        /// publishes order information.
        /// </summary>
        /// <param name="orderInfo"></param>
        public void PublishOrder(PublisherOrder orderInfo, bool historical, bool notifyClients)
        {
            // Pattern shared by the publish and position calls: check the connection, begin the
            // async call, wait with the class timeout, end it, and turn a failed
            // StrategyRunnerResult into ApplicationException with the server's message. On any
            // error the exception is logged, a reconnect runs synchronously and the original
            // exception is rethrown. If the reconnect itself throws, that exception reaches the
            // caller instead.
            try
            {
                IAsyncResult asyncResult = null;
                StrategyRunnerResult strategyRunnerResult = null;

                CheckConnection();

                asyncResult = moProxy.Server.BeginPublishOrder(orderInfo, historical, notifyClients, null, null);
                // WaitForCompletion polls until the operation completes, the class timeout passes
                // (TimeoutException), or the terminate event is signalled.
                if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                strategyRunnerResult = moProxy.Server.EndPublishOrder(asyncResult);

                if (!strategyRunnerResult.Succeeded)
                    throw new ApplicationException(strategyRunnerResult.Exception.Message);
            }
            catch (Exception ex)
            {
                modOTError.LogException(ex, !(ex is FaultException));
                // TryReconnect closes the channel and logs in again before the rethrow, so the
                // next call can find a working channel; it does nothing once Disconnect has set
                // m_closing.
                TryReconnect();
                throw;
            }
        }

        /// <summary>
        /// publishes position information.
        /// </summary>
        /// <param name="positionInfo"></param>
        public void PublishPosition(PublisherPosition positionInfo, bool historical, bool notifyClients)
        {
            // Same flow as PublishOrder, for a single position.
            try
            {
                IAsyncResult asyncResult = null;
                StrategyRunnerResult strategyRunnerResult = null;

                CheckConnection();

                asyncResult = moProxy.Server.BeginPublishPosition(positionInfo, historical, notifyClients, null, null);
                if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                strategyRunnerResult = moProxy.Server.EndPublishPosition(asyncResult);

                if (!strategyRunnerResult.Succeeded)
                    throw new ApplicationException(strategyRunnerResult.Exception.Message);
            }
            catch (Exception ex)
            {
                modOTError.LogException(ex, !(ex is FaultException));
                TryReconnect();
                throw;
            }
        }

        /// <summary>
        /// publishes two objects order and position info at a time in order to have consistency between them
        /// </summary>
        /// <param name="orderInfo"></param>
        /// <param name="positionInfo"></param>
        public void PublishOrderAndPosition(PublisherOrder orderInfo, PublisherPosition positionInfo, bool historical, bool notifyClients)
        {
            // Sends order and position in one server call so both are published together; the
            // error handling is the same as in PublishOrder.
            try
            {
                IAsyncResult asyncResult = null;
                StrategyRunnerResult strategyRunnerResult = null;

                CheckConnection();

                asyncResult = moProxy.Server.BeginPublishOrderAndPosition(orderInfo, positionInfo, historical, notifyClients, null, null);
                if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                strategyRunnerResult = moProxy.Server.EndPublishOrderAndPosition(asyncResult);

                if (!strategyRunnerResult.Succeeded)
                    throw new ApplicationException(strategyRunnerResult.Exception.Message);
            }
            catch (Exception ex)
            {
                modOTError.LogException(ex, !(ex is FaultException));
                TryReconnect();
                throw;
            }
        }

        /// <summary>
        /// Sends the client's open positions and live orders for the given systems and returns the
        /// server's comparison through the ref argument. The ref value is assigned before the
        /// Succeeded check, so when an exception follows, the caller still holds the failed result
        /// object.
        /// </summary>
        public void CheckOpenPositions(List<int> systemIds, List<PublisherPosition> clientOpenPositions, List<PublisherOrder> clientLiveOrders, ref CheckOpenPositionsResult openPositionsResult)
        {
            try
            {
                IAsyncResult asyncResult = null;

                CheckConnection();

                asyncResult = moProxy.Server.BeginCheckOpenPositions(systemIds, clientOpenPositions, clientLiveOrders, null, null);
                if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                openPositionsResult = moProxy.Server.EndCheckOpenPositions(asyncResult);

                if (!openPositionsResult.Succeeded)
                    throw new ApplicationException(openPositionsResult.Exception.Message);
            }
            catch (Exception ex)
            {
                modOTError.LogException(ex, !(ex is FaultException));
                TryReconnect();
                throw;
            }
        }

        /// <summary>
        /// Asks the server to close the listed positions, with the same connection check, wait, and
        /// reconnect-then-rethrow handling as the publish calls.
        /// </summary>
        public void ClosePositions(List<PublisherPosition> positions)
        {
            try
            {
                IAsyncResult asyncResult = null;

                CheckConnection();

                asyncResult = moProxy.Server.BeginClosePositions(positions, null, null);
                if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                var result = moProxy.Server.EndClosePositions(asyncResult);

                if (!result.Succeeded)
                    throw new ApplicationException(result.Exception.Message);
            }
            catch (Exception ex)
            {
                modOTError.LogException(ex, !(ex is FaultException));
                TryReconnect();
                throw;
            }
        }

        /// <summary>
        /// Performs the cleanup of a system on the server
        /// </summary>
        /// <param name="systemId"></param>
        public void CleanupSystem( int systemId, DateTime startDate, bool simulationOnly )
        {
            // Calls the server synchronously, without CheckConnection or the class wait loop. The
            // inner handler reconnects and rethrows, and the outer one logs again and swallows, so
            // callers never see a failure.
            try
            {
                try
                {
                    moProxy.Server.CleanupSystem( systemId, startDate, simulationOnly );
                }            
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    TryReconnect();
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Check if a symbol received from TW is supported by this server
        /// </summary>
        /// <param name="symbol"></param>
        /// <param name="symbolType"></param>
        /// <returns></returns>
        [DataContractFormat]
        public bool SupportsSymbol(string symbol, enuSymbolType symbolType)
        {
            // Same nested handling as CleanupSystem. Any failure, including having no channel,
            // returns false, so false does not distinguish an unsupported symbol from a lost
            // connection.
            try
            {
                try
                {
                    // The symbol type goes over the wire as its integer value.
                    return moProxy.Server.SupportsSymbol(symbol, (int)symbolType);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    TryReconnect();
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Publishes start of a client system
        /// </summary>
        /// <param name="systemId"></param>
        public void PublishSystemStarted(int systemId)
        {
            // Announces the start of a system run. A failure triggers a reconnect and is then
            // logged and swallowed, so the caller cannot tell whether the server recorded the
            // start.
            try
            {
                try
                {
                    IAsyncResult asyncResult = null;
                    StrategyRunnerResult strategyRunnerResult = null;

                    CheckConnection();

                    asyncResult = moProxy.Server.BeginPublishSystemStarted(systemId, null, null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                    strategyRunnerResult = moProxy.Server.EndPublishSystemStarted(asyncResult);

                    if (!strategyRunnerResult.Succeeded)
                        throw new ApplicationException(strategyRunnerResult.Exception.Message);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    TryReconnect();
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// To publish the finish of a system execution 
        /// </summary>
        /// <param name="systemId"></param>
        public bool PublishSystemFinished(int systemId, DateTime startDate, DateTime endDate, List<PublisherOrder> clientOrders, List<PublisherPosition> clientPositions, string clientErrors, ref string serverReport)
        {
            // Sends the run's period, client orders, positions and error text, and waits up to
            // five minutes instead of the class timeout. Returns true only when the server reports
            // no errors at all. The server's report comes back in serverReport, which is cleared
            // first so a failed call leaves it empty. Every exception is logged, triggers a
            // reconnect and ends in false.
            try
            {
                try
                {
                    IAsyncResult asyncResult = null;
                    PublishSystemFinishedResult publishResult = null;

                    serverReport = string.Empty;

                    CheckConnection();

                    asyncResult = moProxy.Server.BeginPublishSystemFinished(systemId, startDate, endDate, clientOrders, clientPositions, clientErrors, null, null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult, TimeSpan.FromMinutes(5));
                    publishResult = moProxy.Server.EndPublishSystemFinished(asyncResult);

                    if (!publishResult.Succeeded)
                        throw new ApplicationException(publishResult.Exception.Message);

                    serverReport = publishResult.Report;
                    return (publishResult.ErrorSeverity == PublishSystemFinishedResult.enuErrorSeverity.enuNoErrors);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    TryReconnect();
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Upload strategy that is shared with others
        /// </summary>
        /// <param name="strategyName"></param>
        public void UploadStrategy(string strategyPath, string strategyName, string profilePath, string vbaPath, string strategyInfoXML)
        {
            // Connects on demand, zips and posts the strategy files over HTTP, then tells the
            // server through the channel about the strategy described by strategyInfoXML. No
            // reconnect is attempted, and all failures, including those of the file upload, are
            // logged and swallowed.
            try
            {
                if ( !Connected )
                    Connect();

                // The HTTP upload must finish before BeginUploadStrategy runs; an exception here
                // skips the channel call entirely.
                UploadStrategyFiles( strategyPath, strategyName, profilePath, vbaPath );

                // now, tell the server to download the strategy from the specific server
                try
                {
                    IAsyncResult asyncResult = null;
                    StrategyRunnerResult strategyRunnerResult = null;

                    asyncResult = moProxy.Server.BeginUploadStrategy(strategyInfoXML, string.Empty, null, null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                    strategyRunnerResult = moProxy.Server.EndUploadStrategy(asyncResult);

                    if (!strategyRunnerResult.Succeeded)
                        throw new ApplicationException(strategyRunnerResult.Exception.Message);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Gets the latest strategy data
        /// </summary>
        public StrategyInfo GetStrategyData(string strategyName, DateTime lastUpdated, ref bool newSignals)
        {
            // Resolves the name case-insensitively to a cached StrategyInfo from the login
            // accounts, then requests data newer than lastUpdated. newSignals is false on entry
            // and becomes true only when the server returns data, in which case the cached entry's
            // LastPublished is advanced to the server's value. Returns the server's StrategyInfo
            // object, not the cached one, or null on any failure, including an unknown name.
            try
            {
                newSignals = false;

                if (!Connected)
                    Connect();

                try
                {
                    IAsyncResult asyncResult = null;
                    StrategyDataResult strategyDataResult = null;

                    StrategyInfo si = GetStrategyObjectFromName(strategyName);

                    if ( si == null )
                        throw new ApplicationException("Server strategy not found: " + strategyName);
                        
                    asyncResult = moProxy.Server.BeginGetStrategyData(si.Id, lastUpdated, true, string.Empty/*algo name*/, null, null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                    strategyDataResult = moProxy.Server.EndGetStrategyData(asyncResult);

                    if (!strategyDataResult.Succeeded)
                        throw new ApplicationException(strategyDataResult.Exception.Message);

                    newSignals = !strategyDataResult.NoData;

                    if (newSignals)
                        si.LastPublished = strategyDataResult.Strategy.LastPublished;

                    return strategyDataResult.Strategy;
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);          
                return null;
            }
        }

        /// <summary>
        /// Subscribes to strategy updates
        /// </summary>
        /// <param name="strategies"></param>
        public void SubscribeToStrategies( List<int> strategies )
        {
            // Connects on demand and asks the server for updates on the given strategy ids;
            // failures are logged and swallowed without a reconnect.
            try
            {
                if (!Connected )
                    Connect();

                try
                {
                    IAsyncResult asyncResult = null;
                    StrategyRunnerResult strategyRunnerResult = null;

                    asyncResult = moProxy.Server.BeginSubscribeToStrategiesUpdates(strategies, string.Empty, null,  null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                    strategyRunnerResult = moProxy.Server.EndSubscribeToStrategiesUpdates(asyncResult);

                    if (!strategyRunnerResult.Succeeded)
                        throw new ApplicationException(strategyRunnerResult.Exception.Message);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Remove all strategies that we are subscribed to
        /// </summary>
        public void UnsubscribeFromAllStrategies()
        {
            // Connects on demand and sends the unsubscribe request with a null id list; failures
            // are logged and swallowed without a reconnect.
            try
            {
                if (!Connected)
                    Connect();

                try
                {
                    IAsyncResult asyncResult = null;
                    StrategyRunnerResult strategyRunnerResult = null;

                    asyncResult = moProxy.Server.BeginUnsubscribeFromStrategiesUpdates( /*strategies*/ null, null, null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                    strategyRunnerResult = moProxy.Server.EndUnsubscribeFromStrategiesUpdates(asyncResult);

                    if (!strategyRunnerResult.Succeeded)
                        throw new ApplicationException(strategyRunnerResult.Exception.Message);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Server will start sending price updates for these symbols
        /// </summary>
        /// <param name="symbols"></param>
        public void AddSymbolsInterest(List<SymbolInfo> symbols)
        {
            // Registers symbols for price updates. It calls neither CheckConnection nor Connect,
            // so with no channel the null proxy throws inside the try and the failure is only
            // logged.
            try
            {
                try
                {
                    IAsyncResult asyncResult = null;
                    StrategyRunnerResult strategyRunnerResult = null;

                    asyncResult = moProxy.Server.BeginAddSymbolsInterest(symbols, null, null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                    strategyRunnerResult = moProxy.Server.EndAddSymbolsInterest(asyncResult);

                    if (!strategyRunnerResult.Succeeded)
                        throw new ApplicationException(strategyRunnerResult.Exception.Message);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Server will stop sending price updates for these symbols
        /// </summary>
        /// <param name="symbols"></param>
        public void RemoveSymbolsInterest(List<SymbolInfo> symbols)
        {
            // Counterpart of AddSymbolsInterest with the same handling: failures are logged and
            // swallowed, and no reconnect is attempted.
            try
            {
                try
                {
                    IAsyncResult asyncResult = null;
                    StrategyRunnerResult strategyRunnerResult = null;

                    asyncResult = moProxy.Server.BeginRemoveSymbolsInterest( symbols, null, null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                    strategyRunnerResult = moProxy.Server.EndRemoveSymbolsInterest(asyncResult);

                    if (!strategyRunnerResult.Succeeded)
                        throw new ApplicationException(strategyRunnerResult.Exception.Message);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Gets latest vote line data from server
        /// </summary>
        /// <param name="strategyId"></param>
        /// <param name="symbol"></param>
        /// <param name="periodicity"></param>
        /// <param name="compression"></param>
        /// <returns></returns>
        public byte[] GetVoteLineData( int strategyId, string symbol, string country, enuSymbolType symbolType, enuPeriodicity periodicity, short compression )
        {
            // Builds a SymbolInfo from symbol, country and type with an empty third field, and
            // sends the periodicity as its integer value. Returns the raw bytes only when the
            // result has data; both no data and any failure give null.
            try
            {
                try
                {
                    IAsyncResult asyncResult = null;
                    VoteLineResult voteLineResult = null;

                    asyncResult = moProxy.Server.BeginGetVoteLine(strategyId, new SymbolInfo(symbol, country, string.Empty, symbolType), (int)periodicity, compression, string.Empty, null, null);
                    if (!asyncResult.CompletedSynchronously) WaitForCompletion(asyncResult);
                    voteLineResult = moProxy.Server.EndGetVoteLine(asyncResult);

                    if (!voteLineResult.Succeeded)
                        throw new ApplicationException(voteLineResult.Exception.Message);

                    return voteLineResult.HasData ? voteLineResult.VoteLineData : null;
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);           
                return null;
            }
        }

        /// <summary>
        /// Gets the last prices of the symbols from server
        /// </summary>
        /// <param name="symbols"></param>
        /// <returns></returns>
        public decimal[] GetLastPrice(SymbolInfo[] symbols)
        {
            // Synchronous call without the class wait loop; null means the call failed and was
            // logged.
            try
            {
                try
                {
                    return moProxy.Server.GetLastPrice(symbols);
                }
                catch (Exception ex)
                {
                    modOTError.LogException(ex, !(ex is FaultException));
                    throw;
                }
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);
                return null;
            }
        }

        /// <summary>
        /// Returns the id given a strategy name
        /// </summary>
        /// <param name="strategyName"></param>
        /// <returns></returns>
        public int StrategyId( string strategyName )
        {
            // Linear search over every account's strategies with a case-insensitive name compare,
            // so the first match wins if names repeat. Returns -1 when no name matches and 0 when
            // the search throws, for example before login while m_accounts is null.
            try
            {
                foreach (var accountInfo in m_accounts)
                    foreach (var strategy in accountInfo.Strategies)
                    {
                        if (string.Compare(strategy.Name, strategyName, true) == 0)
                            return strategy.Id;
                    }

                return -1;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);    
                return 0;
            }
        }

        /// <summary>
        /// Returns the name of a strategy given its id
        /// </summary>
        /// <param name="strategyId"></param>
        /// <returns></returns>
        public string StrategyName( int strategyId )
        {
            // Searches by id across all accounts; both a missing id and an error during the search
            // give an empty string.
            try
            {
                foreach (var accountInfo in m_accounts)
                    foreach (var strategy in accountInfo.Strategies)
                    {
                        if (strategy.Id == strategyId)
                            return strategy.Name;
                    }

                return string.Empty;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);   
                return "";
            }
        }

        /// <summary>
        /// Same case-insensitive search as StrategyId, but returns the cached object itself, so
        /// changes made to it, such as LastPublished in GetStrategyData, are seen by every later
        /// lookup. Unlike the public lookups it does not catch, so a missing account list throws to
        /// the caller.
        /// </summary>
        private StrategyInfo GetStrategyObjectFromName(string strategyName)
        {
            foreach (var accountInfo in m_accounts)
                foreach (var strategy in accountInfo.Strategies)
                {
                    if (string.Compare(strategy.Name, strategyName, true) == 0)
                        return strategy;
                }

            return null;
        }

        /// <summary>
        /// Returns a strategy given its id
        /// </summary>
        /// <param name="strategyId"></param>
        /// <returns></returns>
        public StrategyInfo GetStrategy(int strategyId)
        {
            // Returns the cached object for an id; the Handle* methods rely on this to update the
            // lists in place. Null when not found or on error.
            try
            {
                foreach (var accountInfo in m_accounts)
                    foreach (var strategy in accountInfo.Strategies)
                    {
                        if (strategy.Id == strategyId)
                            return strategy;
                    }

                return null;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
                return null;
            }
        }
        #endregion

        #region Sink event handlers
        /// <summary>
        /// The Handle* methods raise the public events. They are called directly when no
        /// marshalling is needed, or through the cached delegates via BeginInvoke.
        /// </summary>
        protected void HandleConnected()
        {
            if (UserConnectedEvent != null)
                UserConnectedEvent();
        }

        protected void HandleDisconnected(string reason, bool manualReconnect)
        {
            if (UserDisconnectedEvent != null)
                UserDisconnectedEvent(reason, manualReconnect);
        }

        protected void HandleDataFieldsChanged(List<SymbolDataFieldUpdates> updates)
        {
            if (DataFieldsChangedEvent != null)
                DataFieldsChangedEvent(updates);
        }

        protected void HandleAccountUpdated(AccountInfo accountInfo)
        {
            if (AccountUpdatedEvent != null)
                AccountUpdatedEvent(accountInfo);
        }

        /// <summary>
        /// Copies the incoming fields onto the cached strategy with the same id so existing
        /// references stay current, then raises the event with the incoming object. An update for
        /// an unknown id is not added to the lists but is still reported.
        /// </summary>
        protected void HandleStrategyUpdated(StrategyInfo strategyInfo)
        {
            StrategyInfo originalStrategy = GetStrategy(strategyInfo.Id);
            if (originalStrategy != null)
                strategyInfo.CopyTo(originalStrategy, false);

            if (StrategyUpdatedEvent != null)
                StrategyUpdatedEvent(strategyInfo);
        }

        /// <summary>
        /// An id already cached is treated as an update: its fields are copied and no event is
        /// raised. A new strategy is appended to the first account only, which requires at least
        /// one account from login.
        /// </summary>
        protected void HandleStrategyAdded(StrategyInfo strategyInfo)
        {
            StrategyInfo originalStrategy = GetStrategy(strategyInfo.Id);

            if (originalStrategy != null)
            {
                strategyInfo.CopyTo(originalStrategy, false);
            }
            else
            {
                m_accounts[0].Strategies.Add(strategyInfo);

                if (StrategyAddedEvent != null)
                    StrategyAddedEvent(strategyInfo);
            }
        }

        /// <summary>
        /// Looks the id up in every account but removes it from the first account's list. The event
        /// is raised whenever the id was found, and unknown ids are ignored.
        /// </summary>
        protected void HandleStrategyRemoved(int strategyId)
        {
            StrategyInfo strategyInfo = GetStrategy(strategyId);

            if (strategyInfo != null)
            {
                m_accounts[0].Strategies.Remove(strategyInfo);

                if (StrategyRemovedEvent != null)
                    StrategyRemovedEvent(strategyId);
            }
        }

        /// <summary>
        /// Stores the new run status on the cached strategy if present; the event is raised for
        /// unknown ids too.
        /// </summary>
        protected void HandleStrategyStatusChanged(int strategyId, string runStatus, string details)
        {
            StrategyInfo strategyInfo = GetStrategy(strategyId);
            if (strategyInfo != null)
                strategyInfo.RunStatus = runStatus;

            if (StrategyStatusChangedEvent != null)
                StrategyStatusChangedEvent(strategyId, runStatus, details);
        }
        #endregion

        #region IStrategyRunnerServerCallback Members

        /// <summary>
        /// Server callback, also called by TryReconnect after a successful reconnect. mbConnected
        /// is set on the calling thread before the event is queued, so it is already true when the
        /// handler runs.
        /// </summary>
        public void UserConnected()
        {
            try
            {
                mbConnected = true;

                // InvokeRequired is true when the caller is not the thread that created the
                // control's handle. BeginInvoke queues without waiting, so this method returns
                // before any handler runs; the same pattern is used by every callback below.
                if (m_threadSync.InvokeRequired)
                    m_threadSync.BeginInvoke(m_delegateConnected);
                else
                    HandleConnected();
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        /// <summary>
        /// Called by the server and by the keep-alive thread. It clears mbConnected and forwards
        /// the reason and manualReconnect to the event, but does not reconnect.
        /// </summary>
        public void Disconnected(string reason, bool manualReconnect)
        {
            try
            {
                modOTError.Log( "Disconnected from server: " + reason );

                mbConnected = false;

                if (m_threadSync.InvokeRequired)
                    m_threadSync.BeginInvoke(m_delegateDisconnected, reason, manualReconnect);
                else
                    HandleDisconnected(reason, manualReconnect);
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        /// <summary>
        /// Forwards price field updates and records the time as connection activity. The timestamp
        /// is written after BeginInvoke queues the handler, so it reflects arrival rather than when
        /// the event ran.
        /// </summary>
        public void DataFieldsChanged(List<SymbolDataFieldUpdates> updates)
        {
            try
            {
                if (m_threadSync.InvokeRequired)
                    m_threadSync.BeginInvoke(m_delegateDataFieldsChanged, updates);
                else
                    HandleDataFieldsChanged(updates);

                m_lastConnectionActivityTime = DateTime.Now;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        public void AccountUpdated(AccountInfo accountInfo)
        {
            try
            {
                if (m_threadSync.InvokeRequired)
                    m_threadSync.BeginInvoke(m_delegateAccountUpdated, accountInfo);
                else
                    HandleAccountUpdated(accountInfo);

                m_lastConnectionActivityTime = DateTime.Now;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        /// <summary>
        /// The handler decides whether this is a new strategy or an update to one already cached.
        /// </summary>
        public void StrategyAdded(StrategyInfo strategyInfo)
        {
            try
            {
                if (m_threadSync.InvokeRequired)
                    m_threadSync.BeginInvoke(m_delegateStrategyAdded, strategyInfo);
                else
                    HandleStrategyAdded(strategyInfo);

                m_lastConnectionActivityTime = DateTime.Now;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        public void StrategyRemoved(int strategyId)
        {
            try
            {
                if (m_threadSync.InvokeRequired)
                    m_threadSync.BeginInvoke(m_delegateStrategyRemoved, strategyId);
                else
                    HandleStrategyRemoved(strategyId);

                m_lastConnectionActivityTime = DateTime.Now;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        public void StrategyUpdated(StrategyInfo strategyInfo)
        {
            try
            {
                if (m_threadSync.InvokeRequired)
                    m_threadSync.BeginInvoke(m_delegateStrategyUpdated, strategyInfo);
                else
                    HandleStrategyUpdated(strategyInfo);

                m_lastConnectionActivityTime = DateTime.Now;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        /// <summary>
        /// Progress callbacks are accepted and ignored; they do not count as connection activity.
        /// </summary>
        public void StrategyRunProgress(int strategyId, float progress)
        {
        }

        public void StrategyStatusChanged(int strategyId, string status, string details)
        {
            try
            {
                if (m_threadSync.InvokeRequired)
                    m_threadSync.BeginInvoke(m_delegateStrategyStatusChanged, strategyId, status, details);
                else
                    HandleStrategyStatusChanged(strategyId, status, details);

                m_lastConnectionActivityTime = DateTime.Now;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        public void AdminMessage(string sMessage, string format, int displayMode)
        {
            // N/A
        }

        /// <summary>
        /// Server heartbeat: it only refreshes the activity time and neither changes mbConnected
        /// nor raises events. Client heartbeats go the other way, through ImAlive in
        /// KeepAliveThread.
        /// </summary>
        public void HeartBeat()
        {
            try
            {
                m_lastConnectionActivityTime = DateTime.Now;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }
        #endregion
        #region Private methods
        /// <summary>
        /// Builds a map from zip entry name to local source file, zips it into the
        /// StrategyRunner\Temp folder under AppPath, and posts the zip to the upload URL read from
        /// VTWeb.INI, with the login customer number as UserId. Entry names keep the path from the
        /// Strategies or VBA folder down, so the archive mirrors that layout. Dictionary.Add throws
        /// on a repeated entry name, which aborts the whole upload.
        /// </summary>
        void UploadStrategyFiles(string strategyPath, string strategyName, string profilePath, string vbaPath)
        {
            // Local web client to support proxies and such and handle https later
            WebClient wc = new WebClient();

            // Prepare temp directory to use for all files
            var tempDir = modAppUtils.AppPath + Path.DirectorySeparatorChar + "StrategyRunner" + Path.DirectorySeparatorChar + "Temp" + Path.DirectorySeparatorChar;
            if (!Directory.Exists(tempDir))
                Directory.CreateDirectory(tempDir);

            // Prepare strategy path for the zip file
            var tempStrategyPath = Path.GetDirectoryName(strategyPath) + Path.DirectorySeparatorChar + strategyName + ".ots";
            // Example: strategyName "Trend" with strategyPath directly inside a Strategies folder
            // gives the entry Strategies\Trend.ots for the strategy file, whatever its own file
            // name, and Temp\Trend.zip locally; an existing zip of that name is deleted first.
            var zipFileName = tempDir + strategyName + ".zip";

            if (File.Exists(zipFileName))
                File.Delete(zipFileName);

            // The braces below form a plain block that only scopes the temporary variables.
            Dictionary<string, string> Files = new Dictionary<string, string>();
            {

                // Strategy file                
                Files.Add(MakeRelativePath(tempStrategyPath, @"\Strategies\"), strategyPath);

                // profile file
                var tempProfilePath = tempDir + strategyName + ".otp";
                if (File.Exists(tempProfilePath))
                    File.Delete(tempProfilePath);

                // The profile is copied before cleanup, so only the temporary copy is modified:
                // CleanupProfile drops tables from it and compacts it.
                File.Copy(profilePath, tempProfilePath);
                CleanupProfile(tempProfilePath);
                Files.Add(@"Profiles\" + strategyName + ".otp", tempProfilePath);

                // VBA
                // Indicators                
                var tempVBAPath = vbaPath + @"\Indicators";
                if (Directory.Exists(tempVBAPath))
                {
                    // Only top-level .txt files of Indicators, Systems and Stops are included; the
                    // strategy's own folder further down is searched recursively.
                    var txtFiles = Directory.GetFiles(tempVBAPath, "*.txt", SearchOption.TopDirectoryOnly);
                    foreach (var file in txtFiles)
                    {
                        var relative = MakeRelativePath(file, @"\VBA\");
                        Files.Add(relative, file);
                    }
                }

                // System files
                tempVBAPath = vbaPath + @"\Systems";
                if (Directory.Exists(tempVBAPath))
                {
                    var txtFiles = Directory.GetFiles(vbaPath + @"\Systems", "*.txt", SearchOption.TopDirectoryOnly);
                    foreach (var file in txtFiles)
                        Files.Add(MakeRelativePath(file, @"\VBA\"), file);
                }

                // Stop files
                tempVBAPath = vbaPath + @"\Stops";
                if (Directory.Exists(tempVBAPath))
                {
                    var txtFiles = Directory.GetFiles(vbaPath + @"\Stops", "*.txt", SearchOption.TopDirectoryOnly);
                    foreach (var file in txtFiles)
                        Files.Add(MakeRelativePath(file, @"\VBA\"), file);
                }

                // local strategy vba files
                tempVBAPath = vbaPath + @"\Strategies\" + strategyName;
                if (Directory.Exists(tempVBAPath))
                {
                    var txtFiles = Directory.GetFiles(vbaPath + @"\Strategies\" + Path.GetFileNameWithoutExtension(strategyPath), "*.txt", SearchOption.AllDirectories);
                    foreach (var file in txtFiles)
                        Files.Add(MakeRelativePath(file, @"\VBA\"), file);
                }
            }

            // Now, zip all of them up
            Zip.ZipFiles(zipFileName, Files);

            // Upload to storage
            var uploadURL = CIni.LoadStringFromIni(modAppUtils.AppPath + @"\Database\VTWeb.INI", "SignalsServer", "UploadStrategyURL", "http://strategyrunner.example/UploadStrategy.aspx");
            // WebClient.UploadFile throws on an HTTP error status, which stops UploadStrategy
            // before the channel call.
            var response1 = wc.UploadFile(uploadURL + "?UserId=" + modDBUtils.NumericToUS(m_custNum), "POST", zipFileName);

            var responseText = System.Text.Encoding.ASCII.GetString(response1);
        }

        /// <summary>
        /// Uses the class timeout set by Initialize.
        /// </summary>
        private void WaitForCompletion(IAsyncResult oResult)
        {
            WaitForCompletion(oResult, m_timeout);
        }

        /// <summary>
        /// Polls IsCompleted instead of blocking on the wait handle so it can also watch the
        /// terminate event, waiting up to 10 ms on it each round. Throws TimeoutException once more
        /// than timeout has elapsed, and returns without error if the event is signalled. Requires
        /// Connect to have created moEventTerminate.
        /// </summary>
        private void WaitForCompletion(IAsyncResult oResult, TimeSpan timeout)
        {
            DateTime dateStart = DateTime.Now;

            while (!oResult.IsCompleted)
            {
                if (DateTime.Now.Subtract(dateStart) > timeout)
                    throw new TimeoutException("A timeout has occurred, please try action again later.");

                if (moEventTerminate.WaitOne(10, true))
                    return;
            }
        }

        /// <summary>
        /// Detaches the channel event handlers first so a deliberate close does not set
        /// mbChannelClosed, sends Disconnect only while the channel is Opened, then closes or
        /// aborts it. Errors are logged, never thrown, and the finally block clears moProxy even
        /// when both Close and Abort fail.
        /// </summary>
        private void CloseProxy()
        {
            if (moProxy == null)
                return;

            try
            {
                moProxy.InnerDuplexChannel.Closed -= new EventHandler(InnerDuplexChannel_Closed);
                moProxy.InnerDuplexChannel.Faulted -= new EventHandler(InnerDuplexChannel_Faulted);

                if (moProxy.State == CommunicationState.Opened)
                {
                    try
                    {
                        // Disconnect is a call over the channel, so it is attempted only while the
                        // channel is Opened; a failure is logged and closing continues.
                        moProxy.Server.Disconnect();
                    }
                    catch (Exception ex)
                    {
                        modOTError.Log("Disconnect call failed: " + ex.Message);
                    }
                }

                try
                {
                    // Close can throw on a faulted channel or on a timeout. Abort is the fallback
                    // that always tears the channel down locally. Under Mono, Close of a duplex
                    // net.tcp channel waits out its whole timeout, so the channel is aborted there.
                    if (RUNNING_ON_MONO)
                        moProxy.Abort();
                    else
                        moProxy.Close();
                }
                catch
                {
                    moProxy.Abort();
                }
                finally
                {
                    // Under Mono, disposing the inner channel also waits out the timeout, even after
                    // Abort.
                    if (!RUNNING_ON_MONO)
                        moProxy.InnerChannel.Dispose();
                    moProxy = null;
                }
            }
            catch (Exception ex)
            {
                modOTError.Log("Close Proxy failed: " + ex.Message);
            }
        }

        /// <summary>
        /// Synchronous reconnect used after failed calls and by the keep-alive loop. It closes the
        /// current channel, runs the full gateway, channel and login sequence, then calls
        /// UserConnected to mark the state connected and raise UserConnectedEvent. m_closing is
        /// checked between steps because each can take long and Disconnect may start meanwhile.
        /// Exceptions from ConnectInternal propagate to the caller.
        /// </summary>
        private void TryReconnect()
        {
            // if we're closing the client, the server is being killed with its active tasks - just return
            if (m_closing)
                return;

            CloseProxy();

            // if we're closing the client, the server is being killed with its active tasks - just return
            if (m_closing)
                return;

            ConnectInternal(false);

            // if we're closing the client, the server is being killed with its active tasks - just return
            if (m_closing)
                return;

            UserConnected();
        }

        /// <summary>
        /// Teardown for Dispose: stops the keep-alive thread, then closes the channel, or aborts it
        /// if it has faulted, and disposes the inner channel. No Logout or Disconnect call is sent.
        /// On failure the channel is aborted.
        /// </summary>
        private void AbortConnection()
        {
            try
            {
                StopKeepAliveThread();

                if (moProxy != null)
                {
                    moProxy.InnerDuplexChannel.Closed -= new EventHandler(InnerDuplexChannel_Closed);
                    moProxy.InnerDuplexChannel.Faulted -= new EventHandler(InnerDuplexChannel_Faulted);

                    // Close on a faulted WCF channel throws, so a faulted channel is aborted
                    // instead.
                    if (moProxy.State != CommunicationState.Faulted)
                        moProxy.Close();
                    else
                        moProxy.Abort();

                    moProxy.InnerChannel.Dispose();
                    moProxy = null;
                }
            }
            catch (Exception ex)
            {
                if (IsCommunicationException(ex))
                    modOTError.Log("Abort failed (communication exception): " + ex.Message);
                else
                    modOTError.LogException(ex, false);

                if (moProxy != null)
                {
                    moProxy.Abort();
                    moProxy = null;
                }
            }

            mbConnected = false;
        }

        /// <summary>
        /// Runs ConnectThread on a separate thread and waits up to 2.2 times the class timeout,
        /// which is 66 s with the default 30 s; the wait also ends early if the terminate event is
        /// set. A failure captured by the thread is rethrown here, and a channel not in the Opened
        /// state is also an error. The worker gets 5 s to finish before it is aborted. Only after
        /// success are the fault flags reset and the Closed and Faulted events hooked.
        /// </summary>
        internal void ConnectInternal(bool fillStrategyData)
        {
            Thread thrConnect = null;
            object[] oData;
            ManualResetEvent threadFinished;

            CloseProxy();

            m_connectException = null;
            threadFinished = new ManualResetEvent(false);

            thrConnect = new Thread(ConnectThread);
            thrConnect.Name = "StrategyRunner Connection Thread";
            // The finished event and the fill flag travel to the thread in an object array, and
            // ConnectThread unpacks them by position, so the order must match.
            oData = new object[2] { threadFinished, fillStrategyData };

            thrConnect.Start(oData);

            try
            {
                WaitConnect(threadFinished, m_timeout.TotalSeconds * 2.2);

                // Check for MAIN connection issues (not channel level now)
                if (m_connectException != null)
                    throw m_connectException;

                if (moProxy.State != CommunicationState.Opened)
                    throw new ApplicationException(modLocalize.TL("A connection could not be made to the StrategyRunner server."));
            }
            finally
            {
                // Join runs even when the wait threw, so a slow worker is not left running; Abort
                // is the last resort after 5 seconds.
                if (!thrConnect.Join(5000))
                {
                    thrConnect.Abort();
                }
            }

            // Reset after success so stale flags from the previous channel do not make the
            // keep-alive thread report the new one as lost.
            mbChannelFaulted = false;
            mbChannelClosed = false;

            // Hook up to faulted event
            moProxy.InnerDuplexChannel.Closed += new EventHandler(InnerDuplexChannel_Closed);
            moProxy.InnerDuplexChannel.Faulted += new EventHandler(InnerDuplexChannel_Faulted);
        }

        /// <summary>
        /// Runs on the connect thread. It sends the credentials encrypted with EncryptTripleDES,
        /// together with the user name, product name and version, protocol version, OS version, the
        /// fill flag and the settings XML. A failed result becomes ApplicationException with the
        /// server exception as inner. On success the subscribed, owned and account lists and the
        /// login customer number replace the cached ones, and mbConnected is set.
        /// </summary>
        private void LoginInternal(bool fillStrategyData)
        {
            IAsyncResult asyncResult = null;
            LoginResult loginResult = null;

            asyncResult = moProxy.Server.BeginLogin(modCommGlobal.EncryptTripleDES(m_user), modCommGlobal.EncryptTripleDES(m_password), m_user, m_productName, m_productVersion, "", ProtocolInfo.CurrentVersion.ToString(), Environment.OSVersion.ToString(), fillStrategyData, this.BuildXMLSettings(), null, null);
            WaitForCompletion(asyncResult);
            loginResult = moProxy.Server.EndLogin(asyncResult);

            if (!loginResult.Succeeded)
                throw new ApplicationException(loginResult.Exception.Message, loginResult.Exception);

            m_strategiesSubscribed = loginResult.StrategiesSubscribed;
            m_strategiesOwned = loginResult.StrategiesOwned;
            m_accounts = loginResult.Accounts;
            m_custNum = loginResult.CustNum;

            mbConnected = true;
        }

        /// <summary>
        /// Worker body for ConnectInternal: gateway lookup, channel creation and login, in that
        /// order, each timed and logged. Any exception is stored in m_connectException for the
        /// waiting thread. The finished event is set in finally, so the waiter is released on
        /// success and failure alike.
        /// </summary>
        private void ConnectThread(object data)
        {
            ManualResetEvent threadFinished = (ManualResetEvent)((object[])data)[0];
            bool fillStrategyData = (bool)((object[])data)[1];

            try
            {
                m_connectException = null;

                Stopwatch stopwatch = new Stopwatch();
                stopwatch.Start();
                ConnectGateway();
                stopwatch.Stop();
                modOTError.Log("StrategyRunner: Connect and login to Gateway server took {0}", stopwatch.Elapsed);

                stopwatch.Reset();
                stopwatch.Start();
                ConnectStrategyRunner();
                stopwatch.Stop();
                modOTError.Log("StrategyRunner: Connect to StrategyRunner distribution server took {0}", stopwatch.Elapsed);

                stopwatch.Reset();
                stopwatch.Start();
                LoginInternal(fillStrategyData);
                stopwatch.Stop();
                modOTError.Log("StrategyRunner: Login to StrategyRunner distribution server took {0}", stopwatch.Elapsed);
            }
            catch (Exception ex)
            {
                // capture connection exception so that the main thread can decide what to do with it
                m_connectException = ex;
                modOTError.Log("ConnectThread error: " + ex.Message);
            }
            finally
            {
                threadFinished.Set();
            }
        }

        /// <summary>
        /// Builds m_listServers from three sources in priority order: a ForceServer entry in
        /// ServerRouting.ini, the game server from VTWeb.INI in WEB mode, and the servers returned
        /// by a gateway login. The gateway connection is used only to fetch addresses and the
        /// customer number and is disconnected right after. If the gateway step fails but an
        /// address is already known, the error is swallowed and connecting proceeds with that
        /// address. An empty list at the end is an error.
        /// </summary>
        private void ConnectGateway()
        {
            string sIPPort;
            CGatewayConn.CLoginResult cGWLogin = null;
            m_listServers = new List<string>();

            // Try user INI
            sIPPort = CIni.LoadStringFromIni(modAppUtils.AppPath + "/ServerRouting.ini", "EliteTrader", "ForceServer", string.Empty);

            // An empty entry means no forced server.
            if( sIPPort != string.Empty )
                m_listServers.Add( sIPPort );

            // In WEB mode the INI file is downloaded again before being read, and a missing
            // Server1 entry is fatal even when a forced server exists.
            if (m_dataMode == modCommDataFeed.enuDataMode.WEB)
            {
                modUtilityMain.goOTProcessCallback.DownloadWEBIniFile(false);
                sIPPort = CIni.LoadStringFromIni(modAppUtils.AppPath + @"\Database\VTWeb.INI", "EliteTraderGameServer", "Server1", string.Empty);

                if (sIPPort != string.Empty)
                    m_listServers.Add(sIPPort);
                else
                    throw new ApplicationException("Trading game server(s) not found in the config file.");
            }

            CGatewayConn gwConnection = new CGatewayConn();

            try
            {
                // Do a ping
                gwConnection.Connect(m_dataMode, m_user, m_password, m_timeout, ref cGWLogin);

                try
                {
                    if (cGWLogin.Exception != null)
                        throw new ApplicationException(cGWLogin.Exception.Message, cGWLogin.Exception);

                    // Signals mode uses the gateway's signals servers only when no forced server
                    // was given; other non-WEB modes append the publisher servers after any forced
                    // server. Example: a forced entry plus two publisher servers gives three
                    // entries, with the forced one tried first.
                    if (m_dataMode == modCommDataFeed.enuDataMode.e_gwSIGNALS)
                    {
                        if (cGWLogin.asSignalsServers == null || cGWLogin.asSignalsServers.Length == 0)
                            throw new ApplicationException("Signals server is not available");

                        // Override if needed
                        if (m_listServers.Count == 0)
                            for (int nIdx = 0; nIdx < cGWLogin.asSignalsServers.Length; nIdx++)
                                m_listServers.Add(cGWLogin.asSignalsServers[nIdx] + ":" + modDBUtils.NumericToUS(cGWLogin.anSignalsPorts[nIdx]));
                    }
                    else if (m_dataMode == modCommDataFeed.enuDataMode.WEB)
                    {
                        // We already added the game server list. Do nothing
                    }
                    else
                    {
                        if (cGWLogin.asOmniVestPublisherServers == null || cGWLogin.asOmniVestPublisherServers.Length == 0)
                            throw new ApplicationException("Server is not available");

                        // Server names and ports are paired by index, so the port array must be at
                        // least as long as the server array.
                        for (int nIdx = 0; nIdx < cGWLogin.asOmniVestPublisherServers.Length; nIdx++)
                            m_listServers.Add(cGWLogin.asOmniVestPublisherServers[nIdx] + ":" + modDBUtils.NumericToUS(cGWLogin.anOmniVestPublisherPorts[nIdx]));
                    }

                    // This customer number comes from the gateway and is kept apart from
                    // m_custNum, which is set at login.
                    m_customerNumber = cGWLogin.nCustomerNumber;
                }
                finally
                {
                    // we just wanted to get the list of ip/ports from this call
                    gwConnection.Disconnect();
                }
            }
            catch
            {
                // Keeps a forced or INI-supplied server usable when the gateway is unreachable;
                // with nothing in the list, the gateway error is rethrown.
                if (m_listServers.Count == 0)
                    throw;
            }
            finally
            {
                // Disposed whether or not the gateway login succeeded.
                gwConnection.Dispose();
            }

            if (m_listServers.Count == 0)
                throw new ApplicationException("Server not available.");
        }

        /// <summary>
        /// Tries each host in list order, keeps the first channel that is created without an
        /// exception and records its host in m_connectedServer. A failed attempt is cleaned up
        /// quietly and the next host is tried; only the failure of the last host is rethrown.
        /// Example: with h1:9000 and h2:9000, if h1 fails and h2 succeeds, the URI is built for
        /// h2:9000.
        /// </summary>
        private void ConnectStrategyRunner()
        {
            InstanceContext instanceContext = null;
            m_connectedServer = string.Empty;

            for (int i = 0; i < m_listServers.Count; i++)
            {
                string hostAndPort = m_listServers[i];

                try
                {
                    // Create client proxy    
                    instanceContext = new InstanceContext(this);

                    string uri = string.Format("net.tcp://{0}/StrategyRunner/tcp", hostAndPort);
                    moProxy = new StrategyRunnerServerChannel(instanceContext, "StrategyRunnerServerTcp", uri);

                    modOTError.Log("Creating communication channel to {0} succeeded.", hostAndPort);
                    m_connectedServer = hostAndPort;
                    break;
                }
                catch (Exception ex)
                {
                    modOTError.Log("Creating communication channel to {0} failed: {1}", hostAndPort, ex.Message);
                    
                    try
                    {
                        if (moProxy != null)
                        {
                            moProxy.Close();
                            moProxy = null;
                        }

                        if (instanceContext != null)
                        {
                            instanceContext.Close();
                            instanceContext = null;
                        }
                    }
                    catch
                    {
                    }

                    // if it was the last server, rethrow           
                    if (i == m_listServers.Count - 1)
                        throw;
                }
            }
        }

        /// <summary>
        /// Each round waits up to 10 ms on the connect event and then up to 10 ms on the terminate
        /// event, so a round lasts up to about 20 ms. Throws TimeoutException once timeoutSeconds
        /// have passed, and returns normally when either event is set, leaving the caller to check
        /// the outcome.
        /// </summary>
        private void WaitConnect(ManualResetEvent connectEvent, double timeoutSeconds)
        {
            DateTime dateStart;

            for (dateStart = DateTime.Now; ; )
            {
                if (DateTime.Now.Subtract(dateStart).TotalSeconds > timeoutSeconds)
                    throw new TimeoutException(modLocalize.TL("Connect timeout."));

                // add a min wait time to reduce CPU usage
                if (connectEvent.WaitOne(10, true))
                    return;

                // check if app is being terminated              
                if (moEventTerminate.WaitOne(10, true))
                    return;
            }
        }

        /// <summary>
        /// Returns the part of a file path starting at the given root folder.
        /// Throws if the root folder is not part of the path.
        /// </summary>
        private string MakeRelativePath(string filePath, string rootPath)
        {
            // A path built with the local separator ('/' under Mono) is searched as if it were
            // built with backslashes.
            filePath = filePath.Replace(Path.DirectorySeparatorChar, '\\');
            // Example: C:\App\VBA\Systems\a.txt with root \VBA\ is found at index 6, cut to
            // \VBA\Systems\a.txt and stripped of its leading backslash, giving VBA\Systems\a.txt.
            // If the root appears more than once, its first occurrence is used.
            var i = filePath.IndexOf(rootPath);
            if (i < 0)
                throw new ApplicationException(String.Format("Can't find the root path {0} inside the path {1}", rootPath, filePath));

            var res = filePath.Substring(i);
            // Removes leading backslashes one at a time; a leading pair of forward slashes loses
            // one of them. Doubled backslashes are then collapsed to one.
            while (res.StartsWith(@"\") || res.StartsWith(@"//"))
                res = res.Remove(0, 1);

            res = res.Replace(@"\\", @"\");

            return res;
        }

        /// <summary>
        /// Opens the copied profile as a JET database through OLE DB, lists its user tables and
        /// drops every one except Ini, PeriodSettings, _StrategyManager and FocusList, with names
        /// compared case-insensitively. It then closes the connection and compacts the file. It is
        /// called only on the temporary copy made in UploadStrategyFiles.
        /// </summary>
        private void CleanupProfile(string profilePath)
        {
            // Loop through all tables
            var vdb = new CADOConnection();
            vdb.Open(CADOConnection.FormatDSNJET(profilePath));
            try
            {
                string sTableName;

                // The restriction array filters on the fourth schema column, the table type, so
                // only TABLE entries are returned and views and system tables are left alone.
                DataTable dtSchema = vdb.Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] { null, null, null, "TABLE" });

                // Remove data not needed for strategy runner                
                foreach (DataRow drow in dtSchema.Rows)
                {

                    sTableName = drow.Field<string>("TABLE_NAME");

                    // Skip install special internal tables

                    if (string.Compare(sTableName, "Ini", true) == 0 ||
                        string.Compare(sTableName, "PeriodSettings", true) == 0 ||
                        string.Compare(sTableName, "_StrategyManager", true) == 0 ||
                        string.Compare(sTableName, "FocusList", true) == 0)
                        continue;

                    // Closing brackets in the name are doubled so a name containing ] still forms
                    // one bracketed identifier.
                    vdb.ExecuteNonQuery("DROP TABLE [" + sTableName.Replace("]", "]]") + "]");
                }
            }
            finally
            {
                vdb.Close();
            }

            // Need to shrink ASAP to save memory space
            modDBUtils.DBCompact(profilePath);
        }

        /// <summary>
        /// Guard used by the publish and position calls and by PublishSystemStarted and
        /// PublishSystemFinished. It fails fast with ApplicationException, which those callers
        /// treat like any other failure and follow with a reconnect.
        /// </summary>
        private void CheckConnection()
        {
            if (!mbConnected || moProxy == null)
                throw new ApplicationException("Not connected to the server");
        }
        #endregion

        #region WCF Events
        /// <summary>
        /// The channel event handlers only set flags; the keep-alive thread reads them on its next
        /// round and starts the disconnect and reconnect path. They are detached before deliberate
        /// closes so those closes do not set the flags.
        /// </summary>
        public void InnerDuplexChannel_Faulted(object sender, EventArgs e)
        {
            try
            {
                mbChannelFaulted = true;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }

        public void InnerDuplexChannel_Closed(object sender, EventArgs e)
        {
            try
            {
                mbChannelClosed = true;
            }
            catch (Exception ex)
            {
                modOTError.LogError(ex, ex.GetHashCode(), ex.Message, ex.StackTrace);  
            }
        }
        #endregion

        #region Threads Code (KeepAliveThread)
        /// <summary>
        /// Every five seconds, unless the terminate event ends the wait, checks the channel, and an
        /// open channel gets ImAlive. A missing, faulted or closed channel, or a failed ImAlive,
        /// leads to a Disconnected notification while mbConnected is still true, a random pause,
        /// and TryReconnect. Errors, including a failed reconnect, are logged and the loop tries
        /// again on the next round until m_closing is set or the event fires.
        /// </summary>
        private void KeepAliveThread(object oState)
        {
            string lastError = null;

            while (!m_closing)
            {
                try
                {
                    // Wait until the time to send the heart beat message has come
                    if (moEventTerminate.WaitOne(KEEP_ALIVE_INTERVAL, true))
                        break;

                    // Send the heart beat message
                    if (moProxy == null)
                        lastError = Application.ProductName + " communication channel not available.";
                    else if ( mbChannelFaulted || moProxy.State == CommunicationState.Faulted )
                        lastError = Application.ProductName + " communication channel faulted.";
                    else if ( mbChannelClosed || moProxy.State == CommunicationState.Closed)
                        lastError = Application.ProductName + " communication channel closed.";
                    else if (moProxy.State == CommunicationState.Opened)
                    {
                        try
                        {
                            moProxy.Server.ImAlive();
                            // continue skips the disconnect handling below after a successful
                            // heartbeat.
                            continue;
                        }
                        catch (Exception ex)
                        {
                            // Only set error if we get an exception
                            lastError = ex.Message;
                            modOTError.Log("Failed to send heartbeat to the server: " + ex.Message);
                        }
                    }
                        
                    if (lastError == string.Empty)
                        lastError = modLocalize.TL("The connection to the server has been lost.");

                    // Keeps one lost connection from raising repeated disconnect events while
                    // reconnect attempts keep failing, because mbConnected stays false until a
                    // reconnect succeeds.
                    if (mbConnected)
                    {
                        mbConnected = false;

                        // Notify disconnection to client                       
                        Disconnected(lastError, false);
                    }

                    modOTError.Log("Client disconnected - " + lastError);

                    // When many clients lose their connection at the same time, wait a random while
                    // before reconnecting to avoid overloading the servers with attempts to reconnect
                    int retryWaitTimeSec = RandomNumber(1, 10) * 1000;
                    // Next(1, 10) excludes the upper bound, so the pause is 1000 to 9000 ms in
                    // whole seconds; the terminate event still ends it early.
                    if (moEventTerminate.WaitOne(retryWaitTimeSec, true))
                        break;

                    TryReconnect();
                }
                catch (ThreadAbortException)
                {
                    // A ThreadAbortException is rethrown automatically at the end of this catch,
                    // so the loop ends here.
                    modOTError.Log("KeepAliveThread aborted.");
                }
                catch (Exception ex)
                {
                    modOTError.Log("KeepAliveThread error: " + ex.ToString());
                }
            }
        }

        /// <summary>
        /// Signals the terminate event and waits up to 5 seconds for the thread, aborting it
        /// otherwise. The event is manual-reset and stays signalled until Connect replaces it, so
        /// after this every WaitForCompletion and WaitConnect returns at once. Callers must not
        /// already hold moKeepAliveThreadLock.
        /// </summary>
        private void StopKeepAliveThread()
        {
            moKeepAliveThreadLock.EnterWriteLock();
            try
            {
                if (moEventTerminate != null)
                    moEventTerminate.Set();

                if (moKeepAliveThread != null)
                {
                    if (!moKeepAliveThread.Join(5000))
                    {
                        modOTError.Log("KeepAliveThread couldn't be terminated gracefully. Aborting it...");
                        moKeepAliveThread.Abort();
                        modOTError.Log("KeepAliveThread aborted.");
                    }

                    moKeepAliveThread = null;
                }
            }
            finally
            {
                moKeepAliveThreadLock.ExitWriteLock();
            }
        }
        #endregion


        /// <summary>
        /// Creates a new Random on each call, seeded from the clock; the result lies in the
        /// half-open range from min up to, but not including, max.
        /// </summary>
        private int RandomNumber(int min, int max)
        {
            Random random = new Random();
            return random.Next(min, max);
        }

        #region Diagnostics
        /// <summary>
        /// Produces a single Settings element with an empty Account and with FillAllAccounts and
        /// AutoPriceUpdates set to no, written to memory as UTF-8 and read back as a string for the
        /// login call. The writer is flushed and the stream rewound before reading; otherwise the
        /// reader would see nothing.
        /// </summary>
        private string BuildXMLSettings()
        {
            using (MemoryStream memoryStream = new MemoryStream())
            {
                using (XmlTextWriter writer = new XmlTextWriter(memoryStream, System.Text.Encoding.UTF8))
                {
                    writer.WriteStartElement("Settings");

                    writer.WriteAttributeString("Account", string.Empty);
                    writer.WriteAttributeString("FillAllAccounts", "no");
                    writer.WriteAttributeString("AutoPriceUpdates", "no");

                    writer.WriteEndElement();

                    writer.Flush();

                    using (StreamReader reader = new StreamReader(memoryStream))
                    {
                        memoryStream.Seek(0, SeekOrigin.Begin);
                        return reader.ReadToEnd();
                    }
                }
            }
        }
        #endregion


        #region Delegates
        /// <summary>
        /// The delegate types match the callback signatures, so BeginInvoke passes the arguments
        /// through unchanged to the Handle* methods.
        /// </summary>
        public delegate void DisconnectedDelegate(string reason, bool manualReconnect);
        public delegate void ConnectedDelegate();
        public delegate void DataFieldsChangedDelegate(List<SymbolDataFieldUpdates> updates);
        public delegate void AccountUpdatedDelegate(AccountInfo accountInfo);
        public delegate void StrategyStatusChangedDelegate(int strategyId, string status, string details);
        public delegate void StrategyUpdatedDelegate(StrategyInfo strategy);
        public delegate void StrategyAddedDelegate(StrategyInfo strategy);
        public delegate void StrategyRemovedDelegate(int strategyId);

        #endregion
    }
}
