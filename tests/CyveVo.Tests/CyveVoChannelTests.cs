/*
 * Runs one CyveVo publisher server process that all tests of the class share, and drives it over
 * net.tcp as two users: a publisher that owns strategy 1 and a follower whose account subscribes
 * to it. CyveVoFixture writes the users file, starts the server, reads the two addresses the
 * server prints and stops it in Dispose. xUnit hands that single fixture to each test through the
 * constructor. Each test opens its own logged-in channels, with the test instance as their
 * callback object, and aborts them in a finally block. Server state, such as published orders and
 * saved settings, therefore carries over from one test to the next.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using DravoNo;
using StrategyRunner;
using TELDAREL;
using Xunit;

namespace CyveVo.Tests
{
    /// <summary>
    /// The stand-in CyveVo and CyveVo publisher servers started as README starts them: one
    /// CyveVoPublisherServer.exe, which serves both contracts on one host, on free loopback ports.
    /// </summary>
    public class CyveVoFixture : IDisposable
    {
        private readonly string msUsers = Path.GetTempFileName();
        private readonly Process moServer;
        public readonly string ServerAddress, PublisherAddress;

        public CyveVoFixture()
        {
            modOTError.InitError(Path.Combine(Path.GetTempPath(), "CyveVo.Tests"), "Test.log");
            // Strategy 1 is owned by publisher and both accounts list it, so account 1 is the
            // publisher's and account 2 the follower's; the tests load data by these account ids.
            File.WriteAllText(msUsers, "<StrategyRunnerServer>" +
                "<Strategy Id='1' Name='Trend-Daily' ShortName='TD' Owner='publisher' />" +
                "<User Name='publisher' Password='secret' CustNum='1001'><Account Id='1' Name='Publisher' MaxBPPercent='100' Strategies='1' /></User>" +
                "<User Name='follower' Password='secret2' CustNum='1002'><Account Id='2' Name='Follower' MaxBPPercent='100' Strategies='1' /></User>" +
                "</StrategyRunnerServer>");
            // The server path, two fresh loopback ports and the users file are joined with spaces,
            // so a path that holds a space would split into two arguments.
            string sArgs = string.Join(" ", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CyveVoPublisherServer.exe"), FreePort(), FreePort(), msUsers);
            // The same executable that hosts the tests runs the server, with its input and output
            // redirected so the fixture can read the addresses and later write to it.
            moServer = Process.Start(new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, sArgs) { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true });
            // It prints each contract's address once it serves it.
            string[] asLines = new string[2];
            // Both lines are read on a pool thread so the wait can be capped at 30 s; on timeout
            // the server is killed, and the lines left null make the parsing below throw, which
            // fails the fixture.
            if (!System.Threading.Tasks.Task.Run(() => { asLines[0] = moServer.StandardOutput.ReadLine(); asLines[1] = moServer.StandardOutput.ReadLine(); }).Wait(30000)) moServer.Kill();
            // The first printed line gives the publisher contract's address and the second the
            // CyveVo server's; in each line the address is the last space-separated word.
            PublisherAddress = asLines[0].Split(' ').Last();
            ServerAddress = asLines[1].Split(' ').Last();
        }

        /// <summary>
        /// Binding to port 0 makes the OS pick a free loopback port, which is released at once so
        /// the server can bind it next.
        /// </summary>
        private static int FreePort()
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int nPort = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return nPort;
        }

        public void Dispose()
        {
            // Writes a line to the server's standard input and waits up to 10 s for the process to
            // exit before removing the users file.
            moServer.StandardInput.WriteLine();
            moServer.WaitForExit(10000);
            File.Delete(msUsers);
        }
    }

    /// <summary>
    /// Callbacks are not marshalled to the test thread's synchronization context, so the server can
    /// call back while a test is blocked in a call.
    /// </summary>
    [CallbackBehavior(UseSynchronizationContext = false)]
    public class CyveVoChannelTests : IClassFixture<CyveVoFixture>, ICyveVoServerCallback, ICyveVoPublisherServerCallback
    {
        private readonly CyveVoFixture moServer;
        private static readonly SymbolInfo IBM = new SymbolInfo("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock);

        public CyveVoChannelTests(CyveVoFixture server)
        {
            moServer = server;
        }

        /// <summary>
        /// The name and password are sent triple-DES encrypted, as the server compares them, and
        /// the required version that Connect returned goes back in the login.
        /// </summary>
        private OmniVestServerChannel ServerChannel(string sUser, string sPassword)
        {
            OmniVestServerChannel channel = new OmniVestServerChannel(new InstanceContext(this), new NetTcpBinding(SecurityMode.None), new EndpointAddress(moServer.ServerAddress));
            string sLatest, sRequired;
            Assert.True(channel.Server.Connect(out sLatest, out sRequired));
            LoginResult login = channel.Server.EndLogin(channel.Server.BeginLogin(modCommGlobal.EncryptTripleDES(sUser), modCommGlobal.EncryptTripleDES(sPassword), sUser, "RalvaTro", "1.0", sRequired, Environment.OSVersion.ToString(), string.Empty, null, null));
            Assert.True(login.Succeeded);
            return channel;
        }

        /// <summary>
        /// Logs in the same way but always as publisher, the owner of strategy 1; unlike
        /// ServerChannel, it does not check what Connect returns.
        /// </summary>
        private OmniVestPublisherServerChannel PublisherChannel()
        {
            OmniVestPublisherServerChannel channel = new OmniVestPublisherServerChannel(new InstanceContext(this), new NetTcpBinding(SecurityMode.None), new EndpointAddress(moServer.PublisherAddress));
            string sLatest, sRequired;
            channel.Server.Connect(out sLatest, out sRequired);
            Assert.True(channel.Server.EndLogin(channel.Server.BeginLogin(modCommGlobal.EncryptTripleDES("publisher"), modCommGlobal.EncryptTripleDES("secret"), "publisher", "RalvaTro", "1.0", sRequired, Environment.OSVersion.ToString(), string.Empty, null, null)).Succeeded);
            return channel;
        }

        /// <summary>
        /// A 100-share opening buy of IBM in strategy 1 at a last price of 101.5; the tests tell
        /// these orders apart by date and index.
        /// </summary>
        private static OrderInfo Order(DateTime dDate, int nIndex)
        {
            return new OrderInfo { StrategyId = 1, Symbol = IBM, Date = dDate, Index = nIndex, Action = IOrder.enuOrderAction.enuBuy, Quantity = 100, LastPrice = 101.5m, OpeningOrder = true };
        }

        /// <summary>
        /// An order and a position that a publisher publishes come back as an open order (with its
        /// price) and an open position to a follower of the strategy.
        /// </summary>
        [Fact]
        public void PublishedOrderAndPositionAreAFollowersOpenOnes()
        {
            OmniVestServerChannel follower = ServerChannel("follower", "secret2");
            OmniVestPublisherServerChannel publisher = PublisherChannel();
            try
            {
                OrderInfo order = Order(DateTime.Today.AddHours(10), 1);
                Assert.True(publisher.Server.EndPublishOrder(publisher.Server.BeginPublishOrder(order, true, null, null)).Succeeded);

                OpenOrdersResult open = follower.Server.EndGetOpenOrders(follower.Server.BeginGetOpenOrders(null, null));
                OrderInfo got = open.Orders.Single(o => o.Index == 1);
                Assert.Equal(order.Date, got.Date);
                Assert.Equal(100, got.Quantity);
                Assert.Equal(IBM.Key, got.Symbol.Key);
                // The server's only price for IBM is the published order's LastPrice of 101.5, and
                // GetLastPrice is expected to return it.
                Assert.Equal(new[] { 101.5m }, follower.Server.GetLastPrice(new[] { IBM }));

                // Open, as VTBrokerageEngine100 marks a position with no exit yet (exit date 1/1/1970).
                PublisherPosition position = new PublisherPosition(1, "Publisher", "Plan", IBM) { Quantity = 100, CloseableQuantity = 100, ExitDate = new DateTime(1970, 1, 1) };
                publisher.Server.EndPublishPosition(publisher.Server.BeginPublishPosition(position, true, null, null));
                Assert.Equal(100, follower.Server.EndGetOpenPositions(follower.Server.BeginGetOpenPositions(null, null)).Positions.Single(p => p.Symbol.Key == IBM.Key).CloseableQuantity);
            }
            finally
            {
                // Abort drops both channels without a closing exchange, and it also runs after a
                // failed assertion.
                follower.Abort();
                publisher.Abort();
            }
        }

        /// <summary>
        /// The account's settings and trade records are kept as saved; another user's account is
        /// refused.
        /// </summary>
        [Fact]
        public void AccountSettingsAndTradeHistoryRoundTrip()
        {
            OmniVestServerChannel channel = ServerChannel("follower", "secret2");
            try
            {
                // Saving takes no account id, so the settings go to the logged-in follower's
                // account, which is account 2 in the users file.
                channel.Server.EndSaveTradeSettings(channel.Server.BeginSaveTradeSettings("<TradeSettings Size='100' />", null, null));
                Assert.Equal("<TradeSettings Size='100' />", channel.Server.EndLoadTradeSettings(channel.Server.BeginLoadTradeSettings(2, null, null)).DataXML);

                channel.Server.EndSaveTradeHistory(channel.Server.BeginSaveTradeHistory("<Trade Id='1' />", null, null));
                channel.Server.EndTrackExecutedOrder(channel.Server.BeginTrackExecutedOrder("<Trade Id='2' />", null, null));
                channel.Server.EndDeleteTradeHistory(channel.Server.BeginDeleteTradeHistory("<Trade Id='1' />", null, null));
                // Trade 1 is saved and then deleted, and trade 2 is added through
                // TrackExecutedOrder, so only trade 2 remains, wrapped in a TradeHistory element.
                Assert.Equal("<TradeHistory><Trade Id='2' /></TradeHistory>", channel.Server.EndLoadTradeHistory(channel.Server.BeginLoadTradeHistory(2, null, null)).DataXML);

                // Account 1 belongs to publisher, so loading its settings as follower must fault.
                Assert.ThrowsAny<FaultException>(() => channel.Server.EndLoadTradeSettings(channel.Server.BeginLoadTradeSettings(1, null, null)));
            }
            finally
            {
                channel.Abort();
            }
        }

        /// <summary>A publisher's run that holds an order it never published finishes with a report saying so.</summary>
        [Fact]
        public void PublisherRunReportsUnpublishedOrders()
        {
            OmniVestPublisherServerChannel publisher = PublisherChannel();
            try
            {
                DateTime dStart = DateTime.Today.AddDays(-2);
                publisher.Server.EndPublishStrategyStarted(publisher.Server.BeginPublishStrategyStarted("Trend-Daily", null, null));
                OrderInfo published = Order(dStart.AddHours(10), 7), unpublished = Order(dStart.AddHours(11), 8);
                // Only order 7 is published; order 8 is held back so that the finished run can
                // report it.
                publisher.Server.EndPublishOrder(publisher.Server.BeginPublishOrder(published, false, null, null));
                PublishSystemFinishedResult result = publisher.Server.EndPublishStrategyFinished(publisher.Server.BeginPublishStrategyFinished("Trend-Daily", dStart, dStart.AddDays(1), new List<OrderInfo> { published, unpublished }, new List<PublisherPosition>(), string.Empty, null, null));
                Assert.Equal(PublishSystemFinishedResult.enuErrorSeverity.enuMedium, result.ErrorSeverity);
                // The expected report line ends with the unpublished order's date in
                // yyyyMMddHHmmss form and its index 8.
                Assert.Contains("Order not published: 1;IBM;US;1;" + unpublished.Date.ToString("yyyyMMddHHmmss") + ";8", result.Report);
            }
            finally
            {
                publisher.Abort();
            }
        }

        /// <summary>
        /// The callbacks of both contracts are accepted and ignored; no test checks them.
        /// </summary>
        public void OrderPlaced(OrderInfo order) { }
        public void PositionUpdated(PositionInfo position) { }
        public void Disconnected(string sReason, bool bManualReconnect) { }
        public void HeartBeat() { }
        public void DataFieldsChanged(List<SymbolDataFieldUpdates> updates) { }
        public void AccountUpdated(AccountInfo account) { }
    }
}
