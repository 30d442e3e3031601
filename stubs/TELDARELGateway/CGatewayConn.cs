// Stand-in for the gateway client of the TELDAREL library: the vendor's gateway, the sign-in server
// that hands out the customer number and the addresses of its other servers, can't be had. Every
// login answers that the gateway is not reachable, so a StrategyRunner server is found only through
// the settings (ServerRouting.ini [EliteTrader] ForceServer, or VTWeb.INI in web mode).
using System;
using System.ServiceModel;

namespace TELDAREL
{
    public static class modGatewayMain
    {
        /// <summary>
        /// Sets up the gateway library before its first connection; the stand-in keeps no state.
        /// </summary>
        public static void Initialize()
        {
        }
    }

    public class CGatewayConn : IDisposable
    {
        /// <summary>
        /// What a gateway login hands back: the error, or the customer number and the servers.
        /// </summary>
        public class CLoginResult
        {
            public Exception Exception;
            public string[] asSignalsServers;
            public int[] anSignalsPorts;
            public string[] asOmniVestPublisherServers;
            public int[] anOmniVestPublisherPorts;
            public int nCustomerNumber;
        }

        public void Connect(modCommDataFeed.enuDataMode dataMode, string user, string password, TimeSpan timeout, ref CLoginResult loginResult)
        {
            loginResult = new CLoginResult();
            loginResult.Exception = new EndpointNotFoundException("The gateway server is not available.");
        }

        public void Disconnect()
        {
        }

        public void Dispose()
        {
        }
    }
}
