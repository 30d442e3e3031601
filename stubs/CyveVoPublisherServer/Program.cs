// Stand-in for the CyveVo publisher server (see CyveVoPublisherService.cs): the console program.
using System;
using System.IO;
using CyveVoServer;

namespace CyveVoPublisherServer
{
    public static class Program
    {
        /// <summary>
        /// CyveVoPublisherServer.exe [tcpPort [serverTcpPort [users.xml]]]: serves ICyveVoPublisherServer at
        /// net.tcp://127.0.0.1:tcpPort/CyveVoPublisher/tcp and, on the same host, the CyveVo server's
        /// ICyveVoServer at net.tcp://127.0.0.1:serverTcpPort/CyveVo/tcp, so that followers get what
        /// publishers publish; until Enter, or until it is ended where it has no input. The users and
        /// strategies come from StrategyRunnerServer.xml beside it.
        /// </summary>
        public static int Main(string[] args)
        {
            int nTcpPort = args.Length > 0 ? int.Parse(args[0]) : 8734;
            int nServerTcpPort = args.Length > 1 ? int.Parse(args[1]) : 8733;
            string sUsers = args.Length > 2 ? args[2] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StrategyRunnerServer.xml");
            using (CyveVoHost host = new CyveVoHost())
            {
                host.Load(File.ReadAllText(sUsers));
                Console.WriteLine("CyveVo publisher server at " + host.AddService(typeof(CyveVoPublisherService), typeof(CyveVo.ICyveVoPublisherServer), nTcpPort, "CyveVoPublisher"));
                Console.WriteLine("CyveVo server at " + host.AddService(typeof(CyveVoService), typeof(CyveVo.ICyveVoServer), nServerTcpPort, "CyveVo"));
                if (Console.ReadLine() == null) System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
            }
            return 0;
        }
    }
}
