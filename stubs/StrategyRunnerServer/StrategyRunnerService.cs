// Stand-in for the StrategyRunner server: one client session of StrategyRunner's IStrategyRunnerServer
// (see StrategyRunnerHost.cs). A failure is thrown as a FaultException, never put into a result:
// Mono can't serialize a FaultException inside a result.
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using DravoNo;
using StrategyRunner;
using TELDAREL;

namespace StrategyRunnerServer
{
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerSession, ConcurrencyMode = ConcurrencyMode.Multiple, UseSynchronizationContext = false, IncludeExceptionDetailInFaults = true)]
    public class StrategyRunnerService : IStrategyRunnerServer
    {
        private readonly StrategyRunnerHost moHost = StrategyRunnerHost.Current;
        private IStrategyRunnerServerCallback moCallback;
        public IContextChannel Channel;
        public ServerUser User;
        /// <summary>The strategies whose updates this session gets.</summary>
        public readonly HashSet<int> Subscriptions = new HashSet<int>();
        /// <summary>The symbols (keys) whose prices this session gets.</summary>
        public readonly HashSet<string> Interests = new HashSet<string>();

        private readonly object moSendLock = new object();

        /// <summary>
        /// Sends a callback on its own thread, one at a time on the session's channel; a session
        /// that can't take it is dropped.
        /// </summary>
        public void Push(Action<IStrategyRunnerServerCallback> callback)
        {
            IStrategyRunnerServerCallback channel = moCallback;
            if (channel == null) return;
            ThreadPool.QueueUserWorkItem(delegate
            {
                try
                {
                    lock (moSendLock)
                        callback(channel);
                }
                catch (Exception)
                {
                    lock (moHost.Lock)
                        moHost.Sessions.Remove(this);
                }
            });
        }

        private static StrategyRunnerResult Ok()
        {
            return new StrategyRunnerResult(true, null);
        }

        private void CheckLoggedIn()
        {
            if (User == null) throw new FaultException("Not logged in.");
        }

        private ServerStrategy UserStrategy(int nStrategyId, bool bOwned)
        {
            return moHost.UserStrategy(User, nStrategyId, bOwned);
        }

        #region Session
        public IAsyncResult BeginLogin(byte[] anNirvanaID, byte[] anPassword, string sUserName, string sProduct, string sProductVersion, string sAPIVersion, string sProtocolVersion, string sOSVersion, bool fillStrategyData, string sReserved, AsyncCallback oCallback, object oAsyncState)
        {
            ServerUser user = moHost.Authenticate(anNirvanaID, anPassword, sUserName);
            lock (moHost.Lock)
            {
                if (sProtocolVersion != ProtocolInfo.CurrentVersion.ToString())
                    throw new FaultException("Protocol " + sProtocolVersion + " is not supported.");

                User = user;
                moCallback = OperationContext.Current.GetCallbackChannel<IStrategyRunnerServerCallback>();
                Channel = OperationContext.Current.Channel;
                if (!moHost.Sessions.Contains(this)) moHost.Sessions.Add(this);

                LoginResult result = new LoginResult(true, null);
                result.CustNum = user.CustNum;
                result.Accounts = user.Accounts;
                List<StrategyInfo> strategies = user.Accounts.SelectMany(a => a.Strategies).Distinct().ToList();
                result.StrategiesOwned = strategies.Where(s => string.Equals(moHost.Strategies[s.Id].Owner, user.Name, StringComparison.OrdinalIgnoreCase)).ToList();
                result.StrategiesSubscribed = strategies.Except(result.StrategiesOwned).ToList();
                if (fillStrategyData)
                    result.Accounts = user.Accounts.Select(a => { AccountInfo account = new AccountInfo(a.Id, a.Name, a.MaxBPPercent); account.Strategies = a.Strategies.Select(s => StrategyData(moHost.Strategies[s.Id], DateTime.MinValue)).ToList(); return account; }).ToList();
                return UserDirectory.Done(result, oCallback, oAsyncState);
            }
        }

        public LoginResult EndLogin(IAsyncResult oResult)
        {
            return UserDirectory.Data<LoginResult>(oResult);
        }

        public void Logout()
        {
            lock (moHost.Lock)
            {
                moHost.Sessions.Remove(this);
                User = null;
                Subscriptions.Clear();
                Interests.Clear();
            }
        }

        public void ImAlive()
        {
            CheckLoggedIn();
        }

        public bool Disconnect()
        {
            Logout();
            moCallback = null;
            return true;
        }
        #endregion

        #region Subscriber side
        /// <summary>
        /// The strategy with the orders published after dSince (opening and closing ones apart) and
        /// its open positions.
        /// </summary>
        private StrategyInfo StrategyData(ServerStrategy strategy, DateTime dSince)
        {
            StrategyInfo info = new StrategyInfo(strategy.Info.Id, strategy.Info.Name, strategy.Info.ShortName);
            strategy.Info.CopyTo(info, true);
            foreach (Published<PublisherOrder> published in strategy.Orders.Values.Where(p => p.Time > dSince && !p.Historical))
            {
                OrderInfo order = new OrderInfo();
                published.Item.CopyTo(order);
                (published.Item.ClosingOrder ? info.ClosingOrders : info.OpeningOrders).Add(order);
            }
            foreach (Published<PublisherPosition> published in strategy.Positions.Values.Where(p => !p.Closed && !p.Historical))
            {
                PositionInfo position = new PositionInfo();
                published.Item.CopyTo(position);
                info.OpenPositions.Add(position);
            }
            return info;
        }

        public IAsyncResult BeginGetStrategyData(int strategyId, DateTime lastUpdated, bool subscribeToUpdates, string reserved, AsyncCallback oCallback, object oAsyncState)
        {
            lock (moHost.Lock)
            {
                ServerStrategy strategy = UserStrategy(strategyId, false);
                StrategyDataResult result = new StrategyDataResult(true, null);
                result.Strategy = StrategyData(strategy, lastUpdated);
                result.NoData = strategy.Info.LastPublished <= lastUpdated;
                if (subscribeToUpdates) Subscriptions.Add(strategyId);
                return UserDirectory.Done(result, oCallback, oAsyncState);
            }
        }

        public StrategyDataResult EndGetStrategyData(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyDataResult>(oResult);
        }

        public IAsyncResult BeginSubscribeToStrategyUpdates(int strategyId, string reserved, AsyncCallback callback, object asyncState)
        {
            return BeginSubscribeToStrategiesUpdates(new List<int> { strategyId }, reserved, callback, asyncState);
        }

        public StrategyRunnerResult EndSubscribeToStrategyUpdates(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        public IAsyncResult BeginUnsubscribeFromStrategyUpdates(int strategyId, AsyncCallback callback, object asyncState)
        {
            return BeginUnsubscribeFromStrategiesUpdates(new List<int> { strategyId }, callback, asyncState);
        }

        public StrategyRunnerResult EndUnsubscribeFromStrategyUpdates(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        public IAsyncResult BeginSubscribeToStrategiesUpdates(List<int> strategies, string reserved, AsyncCallback callback, object asyncState)
        {
            lock (moHost.Lock)
            {
                foreach (int nId in strategies)
                    UserStrategy(nId, false);
                Subscriptions.UnionWith(strategies);
            }
            return UserDirectory.Done(Ok(), callback, asyncState);
        }

        public StrategyRunnerResult EndSubscribeToStrategiesUpdates(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        /// <summary>A null list drops every subscription.</summary>
        public IAsyncResult BeginUnsubscribeFromStrategiesUpdates(List<int> strategies, AsyncCallback callback, object asyncState)
        {
            lock (moHost.Lock)
            {
                CheckLoggedIn();
                if (strategies == null) Subscriptions.Clear();
                else Subscriptions.ExceptWith(strategies);
            }
            return UserDirectory.Done(Ok(), callback, asyncState);
        }

        public StrategyRunnerResult EndUnsubscribeFromStrategiesUpdates(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        public decimal[] GetLastPrice(SymbolInfo[] symbols)
        {
            CheckLoggedIn();
            return moHost.LastPrice(symbols);
        }

        /// <summary>Remembers the symbols and sends the prices already known at once.</summary>
        public IAsyncResult BeginAddSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState)
        {
            CheckLoggedIn();
            List<SymbolDataFieldUpdates> updates = moHost.AddInterest(Interests, symbols);
            if (updates.Count > 0) Push(cb => cb.DataFieldsChanged(updates));
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public StrategyRunnerResult EndAddSymbolsInterest(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        public IAsyncResult BeginRemoveSymbolsInterest(List<SymbolInfo> symbols, AsyncCallback oCallback, object oAsyncState)
        {
            CheckLoggedIn();
            lock (moHost.Lock)
                Interests.ExceptWith(symbols.Select(s => s.Key));
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public StrategyRunnerResult EndRemoveSymbolsInterest(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        public IAsyncResult BeginGetSymbolLists(AsyncCallback oCallback, object oAsyncState)
        {
            throw new FaultException("The server keeps no symbol lists.");
        }

        public SymbolListsResult EndGetSymbolLists(IAsyncResult oResult)
        {
            return UserDirectory.Data<SymbolListsResult>(oResult);
        }

        /// <summary>
        /// Vote lines come out of the server's own strategy runs, which this stand-in doesn't make:
        /// there is never one to send.
        /// </summary>
        public IAsyncResult BeginGetVoteLine(int strategyId, SymbolInfo symbol, int periodicity, int compression, string requestInfo, AsyncCallback callback, object asyncState)
        {
            lock (moHost.Lock)
                UserStrategy(strategyId, false);
            return UserDirectory.Done(new VoteLineResult(true, null) { HasData = false }, callback, asyncState);
        }

        public VoteLineResult EndGetVoteLine(IAsyncResult oResult)
        {
            return UserDirectory.Data<VoteLineResult>(oResult);
        }

        /// <summary>
        /// Adds the strategy that strategyInfo's XML describes to the user's first account, once
        /// its files have been uploaded (the zip holds Strategies/Name.ots).
        /// </summary>
        public IAsyncResult BeginUploadStrategy(string xmlStrategyInfo, string symbols, AsyncCallback oCallback, object oAsyncState)
        {
            StrategyInfo info = new StrategyInfo(xmlStrategyInfo);
            AccountInfo account;
            lock (moHost.Lock)
            {
                CheckLoggedIn();
                List<string> entries;
                if (!moHost.Uploads.TryGetValue(User.CustNum, out entries) || !entries.Any(e => e.EndsWith("Strategies/" + info.Name + ".ots", StringComparison.OrdinalIgnoreCase)))
                    throw new FaultException("The files of strategy " + info.Name + " have not been uploaded.");
                if (info.Id <= 0 || moHost.Strategies.ContainsKey(info.Id))
                    info.Id = moHost.Strategies.Keys.DefaultIfEmpty(0).Max() + 1;
                moHost.Strategies[info.Id] = new ServerStrategy { Info = info, Owner = User.Name };
                account = User.Accounts[0];
                account.Strategies.Add(info);
            }
            Push(cb => cb.StrategyAdded(info));
            Push(cb => cb.AccountUpdated(account));
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public StrategyRunnerResult EndUploadStrategy(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }
        #endregion

        #region Publisher side
        private static string PositionKey(PublisherPosition position)
        {
            return string.IsNullOrEmpty(position.Id) ? position.Key : position.Id;
        }

        /// <summary>Keeps the order, its price, and tells the subscribed and interested sessions.</summary>
        private void Publish(PublisherOrder order, PublisherPosition position, bool historical, bool notifyClients)
        {
            List<ServerStrategy> changed = new List<ServerStrategy>();
            List<SymbolDataFieldUpdates> prices = new List<SymbolDataFieldUpdates>();
            lock (moHost.Lock)
            {
                DateTime dNow = DateTime.Now;
                if (order != null)
                {
                    ServerStrategy strategy = UserStrategy(order.StrategyId, true);
                    strategy.Orders[order.Key] = new Published<PublisherOrder> { Item = order, Historical = historical, Time = dNow };
                    changed.Add(strategy);
                    decimal price = order.LastPrice != 0 ? order.LastPrice : order.ExecutionPrice;
                    if (price != 0) { moHost.LastPrices[order.Symbol.Key] = price; prices.Add(UserDirectory.PriceUpdate(order.Symbol, price)); }
                }
                if (position != null)
                {
                    ServerStrategy strategy = UserStrategy(position.StrategyId, true);
                    // An open position has no exit date: DateTime.MinValue, or 1/1/1970 as VTBrokerageEngine100's client marks it.
                    strategy.Positions[PositionKey(position)] = new Published<PublisherPosition> { Item = position, Historical = historical, Time = dNow, Closed = position.ExitDate > new DateTime(1970, 1, 1) };
                    if (!changed.Contains(strategy)) changed.Add(strategy);
                    if (position.LastPrice != 0) { moHost.LastPrices[position.Symbol.Key] = position.LastPrice; prices.Add(UserDirectory.PriceUpdate(position.Symbol, position.LastPrice)); }
                }
                if (!historical)
                    foreach (ServerStrategy strategy in changed)
                        strategy.Info.LastPublished = dNow;
            }
            if (historical || !notifyClients) return;
            foreach (StrategyRunnerService session in moHost.SessionsCopy())
            {
                foreach (ServerStrategy strategy in changed.Where(s => session.Subscriptions.Contains(s.Info.Id)))
                {
                    StrategyInfo info;
                    lock (moHost.Lock)
                        info = StrategyData(strategy, DateTime.MinValue);
                    session.Push(cb => cb.StrategyUpdated(info));
                }
                List<SymbolDataFieldUpdates> wanted = prices.Where(p => session.Interests.Contains(p.Symbol.Key)).ToList();
                if (wanted.Count > 0) session.Push(cb => cb.DataFieldsChanged(wanted));
            }
        }

        public IAsyncResult BeginPublishOrder(PublisherOrder order, bool historical, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            Publish(order, null, historical, notifyClients);
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public StrategyRunnerResult EndPublishOrder(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        public IAsyncResult BeginPublishPosition(PublisherPosition position, bool historical, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            Publish(null, position, historical, notifyClients);
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public StrategyRunnerResult EndPublishPosition(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        public IAsyncResult BeginPublishOrderAndPosition(PublisherOrder order, PublisherPosition position, bool historical, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            Publish(order, position, historical, notifyClients);
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public StrategyRunnerResult EndPublishOrderAndPosition(IAsyncResult oResult)
        {
            return UserDirectory.Data<StrategyRunnerResult>(oResult);
        }

        private void StatusChanged(int systemId, string status, string details)
        {
            foreach (StrategyRunnerService session in moHost.SessionsCopy().Where(s => s.Subscriptions.Contains(systemId) || s == this))
                session.Push(cb => cb.StrategyStatusChanged(systemId, status, details));
        }

        public IAsyncResult BeginPublishSystemStarted(int systemId, AsyncCallback callback, object asyncState)
        {
            lock (moHost.Lock)
                UserStrategy(systemId, true).Info.RunStatus = "Running";
            StatusChanged(systemId, "Running", string.Empty);
            return UserDirectory.Done(Ok(), callback, asyncState);
        }

        public StrategyRunnerResult EndPublishSystemStarted(IAsyncResult result)
        {
            return UserDirectory.Data<StrategyRunnerResult>(result);
        }

        /// <summary>
        /// Checks the client's orders and positions of the run against what was published: each
        /// difference is a line of the report (medium severity); client errors make it high.
        /// </summary>
        public IAsyncResult BeginPublishSystemFinished(int systemId, DateTime startDate, DateTime endDate, List<PublisherOrder> todayOrders, List<PublisherPosition> todayPositions, string errors, AsyncCallback callback, object asyncState)
        {
            List<string> report = new List<string>();
            lock (moHost.Lock)
            {
                ServerStrategy strategy = UserStrategy(systemId, true);
                HashSet<string> clientOrders = new HashSet<string>((todayOrders ?? new List<PublisherOrder>()).Select(o => o.Key));
                foreach (PublisherOrder order in todayOrders ?? new List<PublisherOrder>())
                    if (!strategy.Orders.ContainsKey(order.Key)) report.Add("Order not published: " + order.ShortDescription());
                foreach (Published<PublisherOrder> published in strategy.Orders.Values.Where(p => p.Item.Date >= startDate && p.Item.Date <= endDate && !clientOrders.Contains(p.Item.Key)))
                    report.Add("Order published but not run: " + published.Item.ShortDescription());
                foreach (PublisherPosition position in todayPositions ?? new List<PublisherPosition>())
                {
                    Published<PublisherPosition> published;
                    if (!strategy.Positions.TryGetValue(PositionKey(position), out published)) report.Add("Position not published: " + position.ShortDescription());
                    else if (published.Item.Quantity != position.Quantity) report.Add("Position quantity " + position.Quantity + " published as " + published.Item.Quantity + ": " + position.ShortDescription());
                }
                strategy.Info.RunStatus = "Finished";
            }
            if (!string.IsNullOrEmpty(errors)) report.Add("Client errors: " + errors);
            PublishSystemFinishedResult result = new PublishSystemFinishedResult();
            result.Succeeded = true;
            result.ErrorSeverity = !string.IsNullOrEmpty(errors) ? PublishSystemFinishedResult.enuErrorSeverity.enuHigh
                : report.Count > 0 ? PublishSystemFinishedResult.enuErrorSeverity.enuMedium : PublishSystemFinishedResult.enuErrorSeverity.enuNoErrors;
            result.Report = string.Join(Environment.NewLine, report);
            StatusChanged(systemId, "Finished", result.Report);
            return UserDirectory.Done(result, callback, asyncState);
        }

        public PublishSystemFinishedResult EndPublishSystemFinished(IAsyncResult result)
        {
            return UserDirectory.Data<PublishSystemFinishedResult>(result);
        }

        /// <summary>Deletes what the system published from startDate on; simulationOnly keeps the live items.</summary>
        public void CleanupSystem(int strategyId, DateTime startDate, bool simulationOnly)
        {
            lock (moHost.Lock)
            {
                ServerStrategy strategy = UserStrategy(strategyId, true);
                foreach (var item in strategy.Orders.Where(p => p.Value.Item.Date >= startDate && (p.Value.Historical || !simulationOnly)).ToList())
                    strategy.Orders.Remove(item.Key);
                foreach (var item in strategy.Positions.Where(p => p.Value.Item.EntryDate >= startDate && (p.Value.Historical || !simulationOnly)).ToList())
                    strategy.Positions.Remove(item.Key);
            }
        }

        public bool SupportsSymbol(string symbol, int symbolType)
        {
            CheckLoggedIn();
            return !string.IsNullOrEmpty(symbol) && symbolType != (int)enuSymbolType.enuSymbolTypeInvalid && Enum.IsDefined(typeof(enuSymbolType), symbolType);
        }

        /// <summary>
        /// Compares the client's open positions and live (unfilled) orders of the systems with the
        /// published ones.
        /// </summary>
        public IAsyncResult BeginCheckOpenPositions(List<int> systemIds, List<PublisherPosition> clientOpenPositions, List<PublisherOrder> clientLiveOrders, AsyncCallback callback, object asyncState)
        {
            CheckOpenPositionsResult result = new CheckOpenPositionsResult(true, null);
            lock (moHost.Lock)
            {
                List<ServerStrategy> strategies = systemIds.Select(id => UserStrategy(id, true)).ToList();
                Dictionary<string, PublisherPosition> serverPositions = strategies.SelectMany(s => s.Positions.Values).Where(p => !p.Closed && !p.Historical).ToDictionary(p => PositionKey(p.Item), p => p.Item);
                Dictionary<string, PublisherOrder> serverOrders = strategies.SelectMany(s => s.Orders.Values).Where(p => !p.Historical && p.Item.ExecutionDate == DateTime.MinValue).ToDictionary(p => p.Item.Key, p => p.Item);
                foreach (PublisherPosition position in clientOpenPositions ?? new List<PublisherPosition>())
                {
                    PublisherPosition serverPosition;
                    if (!serverPositions.TryGetValue(PositionKey(position), out serverPosition)) result.OpenOnClientButNotOnServer.Add(position);
                    else if (serverPosition.Quantity != position.Quantity) result.QuantityMismatch.Add(serverPosition);
                }
                HashSet<string> clientPositions = new HashSet<string>((clientOpenPositions ?? new List<PublisherPosition>()).Select(PositionKey));
                result.OpenOnServerButNotOnClient.AddRange(serverPositions.Where(p => !clientPositions.Contains(p.Key)).Select(p => p.Value));
                HashSet<string> clientOrders = new HashSet<string>((clientLiveOrders ?? new List<PublisherOrder>()).Select(o => o.Key));
                result.LiveOrdersOnClientButNotOnServer.AddRange((clientLiveOrders ?? new List<PublisherOrder>()).Where(o => !serverOrders.ContainsKey(o.Key)));
                result.LiveOrdersOnServerButNotOnClient.AddRange(serverOrders.Where(o => !clientOrders.Contains(o.Key)).Select(o => o.Value));
            }
            return UserDirectory.Done(result, callback, asyncState);
        }

        public CheckOpenPositionsResult EndCheckOpenPositions(IAsyncResult result)
        {
            return UserDirectory.Data<CheckOpenPositionsResult>(result);
        }

        public IAsyncResult BeginClosePositions(List<PublisherPosition> openPositions, AsyncCallback callback, object asyncState)
        {
            lock (moHost.Lock)
            {
                foreach (PublisherPosition position in openPositions)
                {
                    Published<PublisherPosition> published;
                    if (UserStrategy(position.StrategyId, true).Positions.TryGetValue(PositionKey(position), out published))
                    {
                        published.Closed = true;
                        if (published.Item.ExitDate == DateTime.MinValue) published.Item.ExitDate = DateTime.Now;
                    }
                }
            }
            return UserDirectory.Done(Ok(), callback, asyncState);
        }

        public StrategyRunnerResult EndClosePositions(IAsyncResult result)
        {
            return UserDirectory.Data<StrategyRunnerResult>(result);
        }
        #endregion
    }
}
