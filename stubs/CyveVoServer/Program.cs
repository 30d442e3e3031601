// Stand-in for the CyveVo server (see CyveVoHost.cs): the console program.
using System;
using System.IO;

namespace CyveVoServer
{
    public static class Program
    {
        /// <summary>
        /// CyveVoServer.exe [tcpPort [users.xml]]: serves ICyveVoServer at
        /// net.tcp://127.0.0.1:tcpPort/CyveVo/tcp until Enter, or until it is ended where it has no
        /// input. The users and strategies come from StrategyRunnerServer.xml beside it. It has no
        /// publishers: CyveVoPublisherServer.exe serves this contract too, with theirs, on one host.
        /// </summary>
        public static int Main(string[] args)
        {
            int nTcpPort = args.Length > 0 ? int.Parse(args[0]) : 8733;
            string sUsers = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StrategyRunnerServer.xml");
            using (CyveVoHost host = new CyveVoHost())
            {
                host.Load(File.ReadAllText(sUsers));
                Console.WriteLine("CyveVo server at " + host.AddService(typeof(CyveVoService), typeof(CyveVo.ICyveVoServer), nTcpPort, "CyveVo"));
                if (Console.ReadLine() == null) System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
            }
            return 0;
        }
    }
}
