// Stand-in for the CyveVo servers (see CyveVoHost.cs): what one client session of either contract
// does alike. A failure is thrown as a FaultException, never put into a result: Mono can't
// serialize a FaultException inside a result.
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using CyveVo;
using StrategyRunner;
using StrategyRunnerServer;
using TELDAREL;

namespace CyveVoServer
{
    public abstract class CyveVoSession
    {
        protected readonly CyveVoHost moHost = CyveVoHost.Current;
        public ServerUser User;
        public IContextChannel Channel;
        /// <summary>The symbols (keys) whose prices this session gets.</summary>
        public readonly HashSet<string> Interests = new HashSet<string>();
        /// <summary>The ids of the positions that the client says are open.</summary>
        public List<string> ClientOpenPositions = new List<string>();

        /// <summary>Takes the session's callback channel at login.</summary>
        protected abstract void TakeCallback();
        public abstract void SendHeartBeat();
        public abstract void SendDisconnected(string sReason);
        public abstract void SendPrices(List<SymbolDataFieldUpdates> updates);

        private readonly object moSendLock = new object();

        /// <summary>
        /// Sends a callback on its own thread, one at a time on the session's channel; a session
        /// that can't take it is dropped.
        /// </summary>
        public void Push(Action callback)
        {
            ThreadPool.QueueUserWorkItem(delegate
            {
                try
                {
                    lock (moSendLock)
                        callback();
                }
                catch (Exception)
                {
                    lock (moHost.Lock)
                        moHost.Sessions.Remove(this);
                }
            });
        }

        protected void CheckLoggedIn()
        {
            if (User == null) throw new FaultException("Not logged in.");
        }

        protected ServerStrategy UserStrategy(int nStrategyId, bool bOwned)
        {
            return moHost.UserStrategy(User, nStrategyId, bOwned);
        }

        protected static string OrderKey(OrderInfo order)
        {
            return order.StrategyId.ToString("0") + ";" + order.Symbol.Key + ";" + order.Date.ToString("yyyyMMddHHmmss") + ";" + order.Index.ToString("0");
        }

        protected static CyveVoResult Ok()
        {
            return new CyveVoResult(true, null);
        }

        /// <summary>The server's API version, both the latest and the one required.</summary>
        public bool Connect(out string latestAPIVersion, out string requiredAPIVersion)
        {
            latestAPIVersion = ProtocolInfo.CurrentVersion.ToString();
            requiredAPIVersion = ProtocolInfo.CurrentVersion.ToString();
            return true;
        }

        public void ImAlive()
        {
            CheckLoggedIn();
        }

        public IAsyncResult BeginLogin(byte[] anNirvanaID, byte[] anPassword, string sUserName, string sProduct, string sProductVersion, string sProtocolVersion, string sOSVersion, string sReserved, AsyncCallback oCallback, object oAsyncState)
        {
            ServerUser user = moHost.Authenticate(anNirvanaID, anPassword, sUserName);
            if (sProtocolVersion != ProtocolInfo.CurrentVersion.ToString())
                throw new FaultException("Protocol " + sProtocolVersion + " is not supported.");
            LoginResult result = new LoginResult(true, null);
            lock (moHost.Lock)
            {
                User = user;
                TakeCallback();
                Channel = OperationContext.Current.Channel;
                if (!moHost.Sessions.Contains(this)) moHost.Sessions.Add(this);
                result.CustNum = user.CustNum;
                result.Accounts = user.Accounts;
                List<StrategyInfo> strategies = user.Accounts.SelectMany(a => a.Strategies).Distinct().ToList();
                result.StrategiesOwned = strategies.Where(s => string.Equals(moHost.Strategies[s.Id].Owner, user.Name, StringComparison.OrdinalIgnoreCase)).ToList();
                result.StrategiesSubscribed = strategies.Except(result.StrategiesOwned).ToList();
            }
            return UserDirectory.Done(result, oCallback, oAsyncState);
        }

        public LoginResult EndLogin(IAsyncResult oResult)
        {
            return UserDirectory.Data<LoginResult>(oResult);
        }

        public bool Disconnect()
        {
            lock (moHost.Lock)
            {
                moHost.Sessions.Remove(this);
                User = null;
            }
            return true;
        }

        /// <summary>The live orders not yet filled, of the strategies in the user's accounts.</summary>
        public IAsyncResult BeginGetOpenOrders(AsyncCallback oCallback, object oAsyncState)
        {
            OpenOrdersResult result = new OpenOrdersResult();
            lock (moHost.Lock)
            {
                CheckLoggedIn();
                result.Orders = moHost.Orders.Values.Where(p => !p.Historical && p.Item.ExecutionDate == DateTime.MinValue && User.Accounts.Any(a => a.ContainsStrategy(p.Item.StrategyId))).Select(p => p.Item).ToList();
            }
            result.Succeeded = true;
            return UserDirectory.Done(result, oCallback, oAsyncState);
        }

        public OpenOrdersResult EndGetOpenOrders(IAsyncResult oResult)
        {
            return UserDirectory.Data<OpenOrdersResult>(oResult);
        }

        public IAsyncResult BeginGetOpenPositions(AsyncCallback oCallback, object oAsyncState)
        {
            OpenPositionsResult result = new OpenPositionsResult();
            lock (moHost.Lock)
            {
                CheckLoggedIn();
                result.Positions = moHost.Positions.Values.Where(p => !p.Historical && !p.Closed && User.Accounts.Any(a => a.ContainsStrategy(p.Item.StrategyId))).Select(p => p.Item).ToList();
            }
            result.Succeeded = true;
            return UserDirectory.Done(result, oCallback, oAsyncState);
        }

        public OpenPositionsResult EndGetOpenPositions(IAsyncResult oResult)
        {
            return UserDirectory.Data<OpenPositionsResult>(oResult);
        }

        /// <summary>
        /// Keeps the order (historical for a simulation); with bNotify its price goes to the other
        /// sessions interested in its symbol. The CyveVo server's OrderPlaced and PositionUpdated
        /// callbacks are not sent: they share their action with the calls of the same name, and
        /// Mono's client then takes them for replies and loses its session. A follower asks for
        /// the open orders and positions instead.
        /// </summary>
        protected void StoreOrder(OrderInfo order, bool bHistorical, bool bNotify)
        {
            decimal price = order.LastPrice != 0 ? order.LastPrice : order.ExecutionPrice;
            lock (moHost.Lock)
            {
                UserStrategy(order.StrategyId, true);
                moHost.Orders[OrderKey(order)] = new Published<OrderInfo> { Item = order, Historical = bHistorical, Time = DateTime.Now };
                if (price != 0) moHost.LastPrices[order.Symbol.Key] = price;
            }
            if (bHistorical || !bNotify || price == 0) return;
            foreach (CyveVoSession session in moHost.SessionsCopy().Where(s => s != this && s.Interests.Contains(order.Symbol.Key)))
                session.Push(() => session.SendPrices(new List<SymbolDataFieldUpdates> { UserDirectory.PriceUpdate(order.Symbol, price) }));
        }

        /// <summary>Keeps the position, keyed by its strategy and symbol; a position with no closeable quantity left, or with an exit date, is closed.</summary>
        protected void StorePosition(PositionInfo position, bool bHistorical)
        {
            lock (moHost.Lock)
            {
                UserStrategy(position.StrategyId, true);
                // An open position has no exit date: DateTime.MinValue, or 1/1/1970 as VTBrokerageEngine100's client marks it.
                moHost.Positions[position.Key] = new Published<PositionInfo> { Item = position, Historical = bHistorical, Time = DateTime.Now, Closed = position.CloseableQuantity == 0 || position.ExitDate > new DateTime(1970, 1, 1) };
            }
        }

        public void OrderPlaced(OrderInfo order, bool notifyClients)
        {
            StoreOrder(order, false, notifyClients);
        }

        /// <summary>A strategy's simulated orders and positions, kept apart from the live ones.</summary>
        public IAsyncResult BeginUploadSimulation(int strategyId, List<OrderInfo> orders, List<PositionInfo> positions, AsyncCallback oCallback, object oAsyncState)
        {
            lock (moHost.Lock)
                UserStrategy(strategyId, true);
            foreach (OrderInfo order in orders.Where(o => o.StrategyId == strategyId))
                StoreOrder(order, true, false);
            foreach (PositionInfo position in positions.Where(p => p.StrategyId == strategyId))
                StorePosition(position, true);
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public CyveVoResult EndUploadSimulation(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }

        /// <summary>Deletes the strategy's orders from startDate on, and its positions; simulationOnly keeps the live ones.</summary>
        public void CleanupStrategy(int strategyId, DateTime startDate, bool simulationOnly)
        {
            lock (moHost.Lock)
            {
                UserStrategy(strategyId, true);
                foreach (var item in moHost.Orders.Where(p => p.Value.Item.StrategyId == strategyId && p.Value.Item.Date >= startDate && (p.Value.Historical || !simulationOnly)).ToList())
                    moHost.Orders.Remove(item.Key);
                foreach (var item in moHost.Positions.Where(p => p.Value.Item.StrategyId == strategyId && (p.Value.Historical || !simulationOnly)).ToList())
                    moHost.Positions.Remove(item.Key);
            }
        }

        public decimal[] GetLastPrice(SymbolInfo[] symbols)
        {
            CheckLoggedIn();
            return moHost.LastPrice(symbols);
        }

        public IAsyncResult BeginSetClientOpenPositions(List<string> positionIds, AsyncCallback oCallback, object oAsyncState)
        {
            CheckLoggedIn();
            ClientOpenPositions = new List<string>(positionIds);
            return UserDirectory.Done(new SetClientOpenPositionsResult { Succeeded = true }, oCallback, oAsyncState);
        }

        public SetClientOpenPositionsResult EndSetClientOpenPositions(IAsyncResult oResult)
        {
            return UserDirectory.Data<SetClientOpenPositionsResult>(oResult);
        }

        /// <summary>Remembers the symbols and sends the prices already known at once.</summary>
        public IAsyncResult BeginAddSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState)
        {
            CheckLoggedIn();
            List<SymbolDataFieldUpdates> updates = moHost.AddInterest(Interests, symbols);
            if (updates.Count > 0) Push(() => SendPrices(updates));
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public CyveVoResult EndAddSymbolsInterest(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }

        public IAsyncResult BeginRemoveSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState)
        {
            CheckLoggedIn();
            lock (moHost.Lock)
                Interests.ExceptWith(symbols.Select(s => s.Key));
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public CyveVoResult EndRemoveSymbolsInterest(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }
    }
}
