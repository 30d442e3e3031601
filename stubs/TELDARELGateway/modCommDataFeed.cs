// Part of the stand-in for the TELDAREL communication library (see CGatewayConn.cs): the connection
// modes that its gateway client and the StrategyRunner and Elite clients (StrategyRunner, VTBrokerageEngine100) pass.
namespace TELDAREL
{
    public static class modCommDataFeed
    {
        /// <summary>
        /// Which servers a connection goes to: the live servers, the local (game) ones, the web
        /// trading game's servers named in VTWeb.INI, or the signals servers.
        /// </summary>
        public enum enuDataMode
        {
            enuLiveMode = 0,
            enuLocalhostMode = 1,
            WEB = 2,
            e_gwSIGNALS = 3,
        }
    }
}
