// Stand-in for the StrategyRunner server (see StrategyRunnerHost.cs): the console program.
using System;
using System.IO;

namespace StrategyRunnerServer
{
    public static class Program
    {
        /// <summary>
        /// StrategyRunnerServer.exe [tcpPort [httpPort [users.xml]]]: serves until Enter, or until it
        /// is ended where it has no input. The users and strategies come from StrategyRunnerServer.xml
        /// beside it.
        /// </summary>
        public static int Main(string[] args)
        {
            int nTcpPort = args.Length > 0 ? int.Parse(args[0]) : 8731;
            int nHttpPort = args.Length > 1 ? int.Parse(args[1]) : 8732;
            string sUsers = args.Length > 2 ? args[2] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StrategyRunnerServer.xml");
            using (StrategyRunnerHost host = new StrategyRunnerHost())
            {
                host.Load(File.ReadAllText(sUsers));
                host.Start(nTcpPort, nHttpPort);
                Console.WriteLine("StrategyRunner server at " + host.Address + ", uploads at " + host.UploadURL);
                Console.WriteLine("ServerRouting.ini [EliteTrader] ForceServer=127.0.0.1:" + nTcpPort + "; VTWeb.INI [SignalsServer] UploadStrategyURL=" + host.UploadURL);
                if (Console.ReadLine() == null) System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
            }
            return 0;
        }
    }
}
