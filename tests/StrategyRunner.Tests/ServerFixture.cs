/*
 * Starts a StrategyRunnerHost inside the test process on two free loopback ports and loads it with
 * two users and two strategies. It then writes two settings files in the program folder that point
 * clients at the host's TCP port and upload address. Tests share one fixture through xUnit's class
 * fixture, so the host and its data persist across the tests of a class. Connect builds clients
 * the way the program does, and WaitFor pumps the UI thread while a test waits for events.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using DravoNo;
using StrategyRunnerServer;
using VTUtility100;

namespace StrategyRunner.Tests
{
    /// <summary>
    /// The stand-in StrategyRunner server in this process on free loopback ports, with the program's
    /// settings (ServerRouting.ini, Database\VTWeb.INI in the program's folder) pointing at it.
    /// </summary>
    public class ServerFixture : IDisposable
    {
        /// <summary>
        /// publisher owns strategy 1 only; subscriber's account lists strategies 1 and 2, so it has
        /// a strategy it does not own. CustNum 1001 is the key the upload test reads from
        /// Host.Uploads.
        /// </summary>
        public const string Users =
            "<StrategyRunnerServer>" +
            "<Strategy Id='1' Name='Trend-Daily' ShortName='TD' Owner='publisher' />" +
            "<Strategy Id='2' Name='Swing-Daily' ShortName='SW' Owner='other' />" +
            "<User Name='publisher' Password='secret' CustNum='1001'><Account Id='1' Name='Publisher' MaxBPPercent='100' Strategies='1' /></User>" +
            "<User Name='subscriber' Password='secret2' CustNum='1002'><Account Id='2' Name='Subscriber' MaxBPPercent='100' Strategies='1,2' /></User>" +
            "</StrategyRunnerServer>";

        public readonly StrategyRunnerHost Host = new StrategyRunnerHost();

        public ServerFixture()
        {
            modOTError.InitError(Path.Combine(Path.GetTempPath(), "StrategyRunner.Tests"), "Test.log");
            int nTcpPort = FreePort(), nHttpPort = FreePort();
            Host.Load(Users);
            Host.Start(nTcpPort, nHttpPort);
            // ForceServer under [EliteTrader] gives the client the host's TCP address; the file is
            // rewritten every time a fixture is created.
            File.WriteAllText(Path.Combine(modAppUtils.AppPath, "ServerRouting.ini"), "[EliteTrader]\r\nForceServer=127.0.0.1:" + nTcpPort + "\r\n");
            Directory.CreateDirectory(Path.Combine(modAppUtils.AppPath, "Database"));
            // UploadURL is read from the started host, so this file is written only after Start.
            File.WriteAllText(Path.Combine(modAppUtils.AppPath, "Database", "VTWeb.INI"), "[SignalsServer]\r\nUploadStrategyURL=" + Host.UploadURL + "\r\n");
        }

        private static int FreePort()
        {
            // Binding to port 0 lets the system pick a free port, which is read back and released
            // so that Host.Start can bind it.
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int nPort = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return nPort;
        }

        /// <summary>A client as the program makes one: initialized on this (UI) thread, then connected.</summary>
        public static StrategyRunnerAPI Connect(string sUser, string sPassword)
        {
            StrategyRunnerAPI api = new StrategyRunnerAPI();
            api.Initialize(sUser, sPassword, "RalvaTro", "1.0", 10, TELDAREL.modCommDataFeed.enuDataMode.enuLiveMode, string.Empty);
            api.Connect();
            return api;
        }

        /// <summary>Runs the UI thread's messages until bDone holds or 10 s pass.</summary>
        public static bool WaitFor(Func<bool> bDone)
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (!bDone() && watch.Elapsed.TotalSeconds < 10)
            {
                // DoEvents runs this thread's queued messages between 20 ms sleeps, so work posted
                // to the UI thread can happen while the loop waits.
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            // The condition is checked once more after the loop, so a result that arrives at the
            // deadline still counts; a timeout returns false instead of throwing.
            return bDone();
        }

        public void Dispose()
        {
            Host.Dispose();
        }
    }
}
