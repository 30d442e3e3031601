/*
 * Runs StrategyRunnerAPI clients against the host shared through ServerFixture. The tests cover
 * login and logout, a refused password, publishing to a subscriber, open-position checks, run
 * completion reports, strategy upload, reconnection after a host restart, and server-side removal
 * of a strategy, plus sorting and zip helpers that use no server. Every test that connects
 * disconnects in a finally block. Because the host and what was published to it outlive each test,
 * some tests clear strategy 1 or load extra users first.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using DravoNo;
using Mono.Data.Sqlite;
using TELDAREL;
using Xunit;

namespace StrategyRunner.Tests
{
    public class StrategyRunnerAPITests : IClassFixture<ServerFixture>
    {
        private readonly ServerFixture moServer;
        /// <summary>
        /// All orders and positions use this one IBM stock, which ties them to the same symbol on
        /// strategy 1.
        /// </summary>
        private static readonly SymbolInfo IBM = new SymbolInfo("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock);

        public StrategyRunnerAPITests(ServerFixture server)
        {
            moServer = server;
        }

        /// <summary>
        /// Builds a 100-share order on strategy 1; a buy is marked opening, and any other action is
        /// marked closing. For example, enuSell at 102m gives OpeningOrder false and ClosingOrder
        /// true.
        /// </summary>
        private static PublisherOrder Order(DateTime dDate, IOrder.enuOrderAction eAction, decimal nPrice)
        {
            return new PublisherOrder(1, IBM) { Date = dDate, Action = eAction, Quantity = 100, LastPrice = nPrice, OpeningOrder = eAction == IOrder.enuOrderAction.enuBuy, ClosingOrder = eAction != IOrder.enuOrderAction.enuBuy };
        }

        /// <summary>
        /// The Id is built by ConstructId from the entry date and 1 after the initializer has set
        /// the fields. CheckOpenPositionsReportsMismatches relies on positions with the same entry
        /// date matching each other even when their quantities differ (50 against 100).
        /// </summary>
        private static PublisherPosition Position(DateTime dEntry, int nQuantity)
        {
            PublisherPosition position = new PublisherPosition(1, "Publisher", "Plan", IBM) { EntryDate = dEntry, Quantity = nQuantity };
            position.Id = position.ConstructId(dEntry, 1);
            return position;
        }

        /// <summary>
        /// Connect finds the server through ServerRouting.ini and logs in: the user's accounts and
        /// strategies arrive; Disconnect ends the session at once.
        /// </summary>
        [Fact]
        public void ConnectLogsInAndDisconnectEnds()
        {
            StrategyRunnerAPI api = ServerFixture.Connect("publisher", "secret");
            Assert.True(api.Connected);
            // Trend-Daily has Owner='publisher' in the fixture data, while Swing-Daily belongs to
            // another owner.
            Assert.Contains("Trend-Daily", api.StrategiesOwned.Select(s => s.Name));
            Assert.DoesNotContain("Swing-Daily", api.StrategiesOwned.Select(s => s.Name));
            Assert.Equal(1, api.StrategyId("Trend-Daily"));

            // Only Disconnect is timed; it has to finish within 10 s.
            Stopwatch watch = Stopwatch.StartNew();
            api.Disconnect();
            Assert.False(api.Connected);
            Assert.True(watch.Elapsed.TotalSeconds < 10, "Disconnect took " + watch.Elapsed);
            // An empty session list shows that the host ended the session too, not just the
            // client's Connected flag.
            Assert.Empty(moServer.Host.SessionsCopy());
        }

        [Fact]
        public void WrongPasswordIsRefusedAsBadCredentials()
        {
            // ThrowsAny accepts any exception type; IsBadCredentialsException decides the kind,
            // and ex.ToString() is the failure message.
            Exception ex = Assert.ThrowsAny<Exception>(() => ServerFixture.Connect("publisher", "wrong"));
            Assert.True(StrategyRunnerAPI.IsBadCredentialsException(ex), ex.ToString());
        }

        /// <summary>
        /// An order and a position published with notification reach a second, subscribed client
        /// as a strategy update on its UI thread, in its strategy data and as prices.
        /// </summary>
        [Fact]
        public void PublishedOrderAndPositionReachASubscriber()
        {
            StrategyRunnerAPI publisher = ServerFixture.Connect("publisher", "secret");
            StrategyRunnerAPI subscriber = ServerFixture.Connect("subscriber", "secret2");
            try
            {
                List<StrategyInfo> updates = new List<StrategyInfo>();
                List<SymbolDataFieldUpdates> prices = new List<SymbolDataFieldUpdates>();
                // The test's own thread is recorded so it can be compared with the thread that
                // raises StrategyUpdatedEvent.
                int nUIThread = Thread.CurrentThread.ManagedThreadId, nEventThread = 0;
                subscriber.StrategyUpdatedEvent += s => { updates.Add(s); nEventThread = Thread.CurrentThread.ManagedThreadId; };
                subscriber.DataFieldsChangedEvent += u => prices.AddRange(u);
                // The subscription and symbol interest are set up before the publish, so that the
                // update and the price are meant for this client.
                subscriber.SubscribeToStrategies(new List<int> { 1 });
                subscriber.AddSymbolsInterest(new List<SymbolInfo> { IBM });

                DateTime dNow = DateTime.Today.AddHours(10);
                publisher.PublishOrderAndPosition(Order(dNow, IOrder.enuOrderAction.enuBuy, 101.5m), Position(dNow, 100), false, true);

                // Both an update and a price must arrive; WaitFor pumps this thread so the
                // handlers can run on it.
                Assert.True(ServerFixture.WaitFor(() => updates.Count > 0 && prices.Count > 0));
                Assert.Equal(nUIThread, nEventThread);
                Assert.Equal("IBM", updates[0].OpeningOrders.Single().Symbol.Symbol);
                // 101.5 is the order's LastPrice, which reaches the subscriber as the enuLast
                // field and as its last price.
                Assert.Equal(101.5m, prices[0].FieldUpdates.Single(f => f.Id == enuFieldId.enuLast).Value);
                Assert.Equal(new[] { 101.5m }, subscriber.GetLastPrice(new[] { IBM }));

                bool bNew = false;
                // bNew is passed by ref and set by the call; here it must come back true.
                StrategyInfo data = subscriber.GetStrategyData("Trend-Daily", DateTime.MinValue, ref bNew);
                Assert.True(bNew);
                Assert.Equal(1, data.OpenPositions.Single().StrategyId);
                // Nothing published a vote line for IBM on strategy 1, so the call returns null.
                Assert.Null(subscriber.GetVoteLineData(1, "IBM", "US", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuDaily, 1));
            }
            finally
            {
                publisher.Disconnect();
                subscriber.Disconnect();
            }
        }

        /// <summary>
        /// CheckOpenPositions sets the client's positions against the published ones; a closed
        /// position is no longer open on the server.
        /// </summary>
        [Fact]
        public void CheckOpenPositionsReportsMismatches()
        {
            StrategyRunnerAPI publisher = ServerFixture.Connect("publisher", "secret");
            try
            {
                DateTime dEntry = DateTime.Today.AddDays(-3);
                // The host is shared, and PublishedOrderAndPositionReachASubscriber publishes a
                // strategy 1 position at today 10:00. The final empty check on server-only
                // positions needs strategy 1 cleared first.
                publisher.CleanupSystem(1, DateTime.MinValue, false);
                publisher.PublishPosition(Position(dEntry, 100), false, false);
                // One day later than dEntry, so its Id differs and the server has no matching
                // position.
                PublisherPosition clientOnly = Position(dEntry.AddDays(1), 10);

                CheckOpenPositionsResult result = null;
                // The server holds 100 at dEntry while the client claims 50 under the same Id, so
                // the mismatch reports the server's 100. clientOnly comes back as open on the
                // client only, and result, null before the call, is filled through ref.
                publisher.CheckOpenPositions(new List<int> { 1 }, new List<PublisherPosition> { Position(dEntry, 50), clientOnly }, new List<PublisherOrder>(), ref result);
                Assert.Equal(100, result.QuantityMismatch.Single().Quantity);
                Assert.Equal(clientOnly.Id, result.OpenOnClientButNotOnServer.Single().Id);

                // A position with the same entry date matches the published one. Closing it leaves
                // nothing open on strategy 1, so checking with empty client lists finds no
                // server-only position.
                publisher.ClosePositions(new List<PublisherPosition> { Position(dEntry, 100) });
                publisher.CheckOpenPositions(new List<int> { 1 }, new List<PublisherPosition>(), new List<PublisherOrder>(), ref result);
                Assert.Empty(result.OpenOnServerButNotOnClient);
            }
            finally
            {
                publisher.Disconnect();
            }
        }

        /// <summary>A run whose orders the server never got finishes with errors and a report saying which.</summary>
        [Fact]
        public void PublishSystemFinishedReportsUnpublishedOrders()
        {
            StrategyRunnerAPI publisher = ServerFixture.Connect("publisher", "secret");
            try
            {
                List<string> statuses = new List<string>();
                // Status changes are collected in order; three are expected: Running from
                // PublishSystemStarted, then Finished from each PublishSystemFinished call,
                // including the one that returns false.
                publisher.StrategyStatusChangedEvent += (id, status, details) => statuses.Add(status);
                DateTime dStart = DateTime.Today.AddDays(-1);
                publisher.PublishSystemStarted(1);
                PublisherOrder published = Order(dStart.AddHours(10), IOrder.enuOrderAction.enuBuy, 100m);
                publisher.PublishOrder(published, false, false);
                string sReport = null;
                // The only listed order was published, so the run finishes without errors.
                Assert.True(publisher.PublishSystemFinished(1, dStart, DateTime.Today, new List<PublisherOrder> { published }, new List<PublisherPosition>(), string.Empty, ref sReport));

                PublisherOrder unpublished = Order(dStart.AddHours(11), IOrder.enuOrderAction.enuSell, 102m);
                // unpublished was never sent, so the call returns false and its ShortDescription
                // appears in sReport; the same ref variable is reused from the first call.
                Assert.False(publisher.PublishSystemFinished(1, dStart, DateTime.Today, new List<PublisherOrder> { published, unpublished }, new List<PublisherPosition>(), string.Empty, ref sReport));
                Assert.Contains(unpublished.ShortDescription(), sReport);
                Assert.True(ServerFixture.WaitFor(() => statuses.Count == 3));
                Assert.Equal(new[] { "Running", "Finished", "Finished" }, statuses);
            }
            finally
            {
                publisher.Disconnect();
            }
        }

        /// <summary>
        /// Sharing a strategy zips its file, a copy of its profile trimmed to the kept tables and its
        /// formula files, posts the zip to VTWeb.INI's upload address, and the server adds the
        /// strategy to the user's account.
        /// </summary>
        [Fact]
        public void UploadStrategySendsItsFilesAndAddsTheStrategy()
        {
            // A GUID-named folder holds a Strategies file, a VBA\Indicators formula and a SQLite
            // profile with two tables, Ini and Trades.
            string sRoot = Path.Combine(Path.GetTempPath(), "StrategyRunner.Tests." + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(sRoot, "Strategies"));
            Directory.CreateDirectory(Path.Combine(sRoot, "VBA", "Indicators"));
            File.WriteAllText(Path.Combine(sRoot, "Strategies", "Breakout.ots"), "strategy");
            File.WriteAllText(Path.Combine(sRoot, "VBA", "Indicators", "MyAverage.txt"), "formula");
            string sProfile = Path.Combine(sRoot, "Breakout.otp");
            // Disposing the connection closes the profile database before the upload reads it.
            using (SqliteConnection db = new SqliteConnection("Data Source=" + sProfile + ";Version=3"))
            {
                db.Open();
                new SqliteCommand("CREATE TABLE Ini (Name TEXT); CREATE TABLE Trades (Id INTEGER)", db).ExecuteNonQuery();
            }

            StrategyRunnerAPI publisher = ServerFixture.Connect("publisher", "secret");
            try
            {
                List<StrategyInfo> added = new List<StrategyInfo>();
                publisher.StrategyAddedEvent += s => added.Add(s);
                // The arguments are the strategy file, its name, the profile, the VBA root folder
                // and the strategy's info XML.
                publisher.UploadStrategy(sRoot + @"\Strategies\Breakout.ots", "Breakout", sProfile, sRoot + @"\VBA", "<StrategyInfo Name='Breakout' Type='Trend' />");

                // Uploads are keyed by CustNum 1001, publisher's number. The entries are zip paths
                // with forward slashes: the profile under Profiles, the strategy under Strategies,
                // and formula files relative to the VBA root. They are sorted so the comparison
                // does not depend on zip order.
                Assert.Equal(new[] { "Profiles/Breakout.otp", "Strategies/Breakout.ots", "VBA/Indicators/MyAverage.txt" }, moServer.Host.Uploads[1001].OrderBy(s => s));
                Assert.True(ServerFixture.WaitFor(() => added.Count == 1));
                // The added strategy's Id is above 2, the highest Id in the fixture's data.
                Assert.True(publisher.StrategyId("Breakout") > 2);
                // The trimmed profile copy is read from StrategyRunner\Temp under the program
                // folder. group_concat of the table names equals "Ini" only if Trades was dropped
                // and Ini kept.
                string sTrimmed = Path.Combine(VTUtility100.modAppUtils.AppPath, "StrategyRunner", "Temp", "Breakout.otp");
                using (SqliteConnection db = new SqliteConnection("Data Source=" + sTrimmed + ";Version=3"))
                {
                    db.Open();
                    Assert.Equal("Ini", new SqliteCommand("SELECT group_concat(name) FROM sqlite_master WHERE type = 'table'", db).ExecuteScalar());
                }
            }
            finally
            {
                publisher.Disconnect();
                Directory.Delete(sRoot, true);
            }
        }

        /// <summary>
        /// When the server goes away, the client reports the disconnection, and the keep-alive
        /// thread logs in again once the server is back.
        /// </summary>
        [Fact]
        public void KeepAliveReconnectsAfterTheServerRestarts()
        {
            StrategyRunnerAPI subscriber = ServerFixture.Connect("subscriber", "secret2");
            try
            {
                bool bDisconnected = false, bConnected = false;
                subscriber.UserDisconnectedEvent += (reason, manual) => bDisconnected = true;
                subscriber.UserConnectedEvent += () => bConnected = true;
                // The ports are read from the host's addresses so Start can bind the same ones
                // again; ServerRouting.ini still names the TCP port.
                int nPort = new Uri(moServer.Host.Address).Port, nHttpPort = new Uri(moServer.Host.UploadURL).Port;
                moServer.Host.Dispose();
                Assert.True(ServerFixture.WaitFor(() => bDisconnected));
                Assert.False(subscriber.Connected);
                // The same host object is started again after Dispose.
                moServer.Host.Start(nPort, nHttpPort);

                Stopwatch watch = Stopwatch.StartNew();
                // Each WaitFor gives up after 10 s, so the loop gives the keep-alive thread up to
                // about 40 s in all to log in again.
                while (!bConnected && watch.Elapsed.TotalSeconds < 40)
                    ServerFixture.WaitFor(() => bConnected);
                Assert.True(bConnected);
                Assert.True(subscriber.Connected);
                Assert.Contains(moServer.Host.SessionsCopy(), s => s.User.Name == "subscriber");
            }
            finally
            {
                subscriber.Disconnect();
            }
        }

        /// <summary>A strategy the server takes away leaves the client's account, with its event.</summary>
        [Fact]
        public void StrategyRemovedByTheServerLeavesTheAccount()
        {
            // A user whose only strategy is 9 is loaded into the shared host before connecting.
            moServer.Host.Load("<StrategyRunnerServer><Strategy Id='9' Name='Old-Daily' ShortName='OD' Owner='other' /><User Name='reader' Password='r' CustNum='1009'><Account Id='9' Name='Reader' MaxBPPercent='100' Strategies='9' /></User></StrategyRunnerServer>");
            StrategyRunnerAPI reader = ServerFixture.Connect("reader", "r");
            try
            {
                int nRemoved = 0;
                reader.StrategyRemovedEvent += id => nRemoved = id;
                moServer.Host.RemoveStrategy(9);
                Assert.True(ServerFixture.WaitFor(() => nRemoved == 9));
                // StrategyId returns -1 for a name that is no longer on the account.
                Assert.Equal(-1, reader.StrategyId("Old-Daily"));
            }
            finally
            {
                reader.Disconnect();
            }
        }

        /// <summary>Published orders and positions sort by symbol first.</summary>
        [Fact]
        public void OrdersAndPositionsSortBySymbol()
        {
            // Apart from strategy 1 and the symbol, no field is set on these orders and positions,
            // so the symbol decides the order and AAPL sorts before IBM.
            SymbolInfo aapl = new SymbolInfo("AAPL", "US", "NASDAQ", enuSymbolType.enuSymbolTypeStock);
            List<PublisherOrder> orders = new List<PublisherOrder> { new PublisherOrder(1, IBM), new PublisherOrder(1, aapl) };
            orders.Sort();
            Assert.Equal("AAPL", orders[0].Symbol.Symbol);
            List<PublisherPosition> positions = new List<PublisherPosition> { new PublisherPosition(1, "A", "P", IBM), new PublisherPosition(1, "A", "P", aapl) };
            positions.Sort();
            Assert.Equal("AAPL", positions[0].Symbol.Symbol);
        }

        /// <summary>A zip that Zip makes from files reads back with the same entries and contents, and a file
        /// that ZipFile appends joins them.</summary>
        [Fact]
        public void ZipFilesAndUnZipRoundTrip()
        {
            string sDir = Path.Combine(Path.GetTempPath(), "StrategyRunner.Tests." + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(sDir);
            File.WriteAllText(Path.Combine(sDir, "a.txt"), "first");
            File.WriteAllText(Path.Combine(sDir, "b.txt"), "second");
            // Each key is the name inside the zip and each value the source file; the key
            // Sub\b.txt extracts into a Sub folder under the output.
            Zip.ZipFiles(Path.Combine(sDir, "x.zip"), new Dictionary<string, string> { { "a.txt", Path.Combine(sDir, "a.txt") }, { @"Sub\b.txt", Path.Combine(sDir, "b.txt") } });
            Zip.UnZip(Path.Combine(sDir, "x.zip"), Path.Combine(sDir, "out"));
            Assert.Equal("first", File.ReadAllText(Path.Combine(sDir, "out", "a.txt")));
            Assert.Equal("second", File.ReadAllText(Path.Combine(sDir, "out", "Sub", "b.txt")));
            File.WriteAllText(Path.Combine(sDir, "c.txt"), "third");
            // With true, c.txt is added to the existing x.zip; reading a.txt back from out2 shows
            // the earlier entries are kept.
            Zip.ZipFile(Path.Combine(sDir, "x.zip"), Path.Combine(sDir, "c.txt"), true);
            Zip.UnZip(Path.Combine(sDir, "x.zip"), Path.Combine(sDir, "out2"));
            Assert.Equal("first", File.ReadAllText(Path.Combine(sDir, "out2", "a.txt")));
            Assert.Equal("third", File.ReadAllText(Path.Combine(sDir, "out2", "c.txt")));
            Directory.Delete(sDir, true);
        }
    }
}
