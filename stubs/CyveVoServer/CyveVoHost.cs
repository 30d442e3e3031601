// Stand-in for the CyveVo servers, which can't be had: hosts CyveVo's own contracts (ICyveVoServer,
// and ICyveVoPublisherServer for the publisher stand-in) over net.tcp on 127.0.0.1. It keeps the
// users and strategies (StrategyRunnerServer.xml), the orders and positions placed and published,
// the accounts' settings and trade records, and the sessions in memory; every answer is computed
// from what the clients sent.
using System;
using System.Collections.Generic;
using System.ServiceModel;
using System.Threading;
using StrategyRunner;
using StrategyRunnerServer;

namespace CyveVoServer
{
    public class CyveVoHost : UserDirectory, IDisposable
    {
        public readonly Dictionary<string, Published<OrderInfo>> Orders = new Dictionary<string, Published<OrderInfo>>();
        public readonly Dictionary<string, Published<PositionInfo>> Positions = new Dictionary<string, Published<PositionInfo>>();
        /// <summary>Each user's settings by kind (connection, trade settings, preferences, ...), as XML.</summary>
        public readonly Dictionary<string, Dictionary<string, string>> Settings = new Dictionary<string, Dictionary<string, string>>(StringComparer.OrdinalIgnoreCase);
        /// <summary>Each user's trade records by kind (trade history, closed trades), as XML items.</summary>
        public readonly Dictionary<string, Dictionary<string, List<string>>> Records = new Dictionary<string, Dictionary<string, List<string>>>(StringComparer.OrdinalIgnoreCase);
        public readonly List<CyveVoSession> Sessions = new List<CyveVoSession>();

        private readonly List<ServiceHost> moHosts = new List<ServiceHost>();
        private Timer moHeartBeat;

        public static CyveVoHost Current { get; private set; }

        /// <summary>Serves one contract at net.tcp://127.0.0.1:nPort/sPath/tcp; returns that address.</summary>
        public string AddService(Type service, Type contract, int nPort, string sPath)
        {
            Current = this;
            string sAddress = string.Format("net.tcp://127.0.0.1:{0}/{1}/tcp", nPort, sPath);
            moHosts.Add(OpenService(service, contract, sAddress));
            if (moHeartBeat == null)
                moHeartBeat = new Timer(delegate { foreach (CyveVoSession session in SessionsCopy()) session.Push(session.SendHeartBeat); }, null, 30000, 30000);
            return sAddress;
        }

        public List<CyveVoSession> SessionsCopy()
        {
            lock (Lock)
                return new List<CyveVoSession>(Sessions);
        }

        /// <summary>Tells every session that the server goes down, then closes.</summary>
        public void Dispose()
        {
            if (moHeartBeat != null) moHeartBeat.Dispose();
            moHeartBeat = null;
            foreach (CyveVoSession session in SessionsCopy())
                session.Push(() => session.SendDisconnected("The server is shutting down."));
            Thread.Sleep(200);
            foreach (CyveVoSession session in SessionsCopy())
                session.Channel.Abort();
            lock (Lock)
                Sessions.Clear();
            foreach (ServiceHost host in moHosts)
                host.Abort();
            moHosts.Clear();
        }
    }
}
