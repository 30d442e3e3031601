// Stand-in for the CyveVo publisher server, which can't be had: one client session of CyveVo's
// ICyveVoPublisherServer, on the CyveVo stand-in's host (stubs/CyveVoServer/CyveVoHost.cs), so
// that what a publisher publishes reaches the CyveVo server's clients served by the same host.
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using CyveVo;
using CyveVoServer;
using StrategyRunner;
using StrategyRunnerServer;
using TELDAREL;

namespace CyveVoPublisherServer
{
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerSession, ConcurrencyMode = ConcurrencyMode.Multiple, UseSynchronizationContext = false, IncludeExceptionDetailInFaults = true)]
    public class CyveVoPublisherService : CyveVoSession, ICyveVoPublisherServer
    {
        private ICyveVoPublisherServerCallback moCallback;

        protected override void TakeCallback()
        {
            moCallback = OperationContext.Current.GetCallbackChannel<ICyveVoPublisherServerCallback>();
        }

        public override void SendHeartBeat() { moCallback.HeartBeat(); }
        public override void SendDisconnected(string sReason) { moCallback.Disconnected(sReason, false); }
        public override void SendPrices(List<SymbolDataFieldUpdates> updates) { moCallback.DataFieldsChanged(updates); }

        private static PositionInfo Info(PublisherPosition position)
        {
            PositionInfo info = new PositionInfo();
            position.CopyTo(info);
            return info;
        }

        public void PositionUpdated(PublisherPosition position, bool notifyClients)
        {
            StorePosition(Info(position), false);
        }

        /// <summary>The user's own strategy of that name.</summary>
        private ServerStrategy OwnStrategy(string sStrategy)
        {
            CheckLoggedIn();
            lock (moHost.Lock)
            {
                StrategyInfo info = User.Accounts.SelectMany(a => a.Strategies).FirstOrDefault(s => string.Equals(s.Name, sStrategy, StringComparison.OrdinalIgnoreCase));
                if (info == null) throw new FaultException("The account has no strategy " + sStrategy + ".");
                return UserStrategy(info.Id, true);
            }
        }

        public IAsyncResult BeginUploadSimulationCompleted(int strategyId, AsyncCallback oCallback, object oAsyncState)
        {
            lock (moHost.Lock)
                UserStrategy(strategyId, true).Info.RunStatus = "Simulated";
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public CyveVoResult EndUploadSimulationCompleted(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }

        public IAsyncResult BeginPublishStrategyStarted(string strategy, AsyncCallback oCallback, object oAsyncState)
        {
            OwnStrategy(strategy).Info.RunStatus = "Running";
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public CyveVoResult EndPublishStrategyStarted(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }

        /// <summary>
        /// Checks the client's orders and positions of the run against what was published: each
        /// difference is a line of the report (medium severity); client errors make it high.
        /// </summary>
        public IAsyncResult BeginPublishStrategyFinished(string strategy, DateTime startDate, DateTime endDate, List<OrderInfo> clientOrders, List<PublisherPosition> clientPositions, string errors, AsyncCallback oCallback, object oAsyncState)
        {
            int nId = OwnStrategy(strategy).Info.Id;
            List<string> report = new List<string>();
            lock (moHost.Lock)
            {
                HashSet<string> orders = new HashSet<string>(clientOrders.Select(OrderKey));
                report.AddRange(clientOrders.Where(o => !moHost.Orders.ContainsKey(OrderKey(o))).Select(o => "Order not published: " + OrderKey(o)));
                report.AddRange(moHost.Orders.Values.Where(p => p.Item.StrategyId == nId && !p.Historical && p.Item.Date >= startDate && p.Item.Date <= endDate && !orders.Contains(OrderKey(p.Item))).Select(p => "Order published but not run: " + OrderKey(p.Item)));
                foreach (PositionInfo position in clientPositions.Select(Info))
                {
                    Published<PositionInfo> published;
                    if (!moHost.Positions.TryGetValue(position.Key, out published)) report.Add("Position not published: " + position.Key);
                    else if (published.Item.CloseableQuantity != position.CloseableQuantity) report.Add("Position quantity " + position.CloseableQuantity + " published as " + published.Item.CloseableQuantity + ": " + position.Key);
                }
                moHost.Strategies[nId].Info.RunStatus = "Finished";
            }
            if (!string.IsNullOrEmpty(errors)) report.Add("Client errors: " + errors);
            PublishSystemFinishedResult result = new PublishSystemFinishedResult();
            result.Succeeded = true;
            result.ErrorSeverity = !string.IsNullOrEmpty(errors) ? PublishSystemFinishedResult.enuErrorSeverity.enuHigh
                : report.Count > 0 ? PublishSystemFinishedResult.enuErrorSeverity.enuMedium : PublishSystemFinishedResult.enuErrorSeverity.enuNoErrors;
            result.Report = string.Join(Environment.NewLine, report);
            return UserDirectory.Done(result, oCallback, oAsyncState);
        }

        public PublishSystemFinishedResult EndPublishStrategyFinished(IAsyncResult oResult)
        {
            return UserDirectory.Data<PublishSystemFinishedResult>(oResult);
        }

        public IAsyncResult BeginPublishOrder(OrderInfo order, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            StoreOrder(order, false, notifyClients);
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public CyveVoResult EndPublishOrder(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }

        public IAsyncResult BeginPublishPosition(PublisherPosition position, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            StorePosition(Info(position), false);
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public CyveVoResult EndPublishPosition(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }

        public IAsyncResult BeginPublishOrderAndPosition(OrderInfo order, PublisherPosition position, bool notifyClients, AsyncCallback oCallback, object oAsyncState)
        {
            StoreOrder(order, false, notifyClients);
            StorePosition(Info(position), false);
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        public CyveVoResult EndPublishOrderAndPosition(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }
    }
}
