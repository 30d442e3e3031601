// Stand-in for the CyveVo server (see CyveVoHost.cs): one client session of CyveVo's ICyveVoServer.
// The account's settings are kept as the XML the client saves, by kind, for the logged-in user;
// the trade records (history, closed trades) as a list of XML items.
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using CyveVo;
using StrategyRunner;
using StrategyRunnerServer;
using TELDAREL;

namespace CyveVoServer
{
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerSession, ConcurrencyMode = ConcurrencyMode.Multiple, UseSynchronizationContext = false, IncludeExceptionDetailInFaults = true)]
    public class CyveVoService : CyveVoSession, ICyveVoServer
    {
        private ICyveVoServerCallback moCallback;

        protected override void TakeCallback()
        {
            moCallback = OperationContext.Current.GetCallbackChannel<ICyveVoServerCallback>();
        }

        public override void SendHeartBeat() { moCallback.HeartBeat(); }
        public override void SendDisconnected(string sReason) { moCallback.Disconnected(sReason, false); }
        public override void SendPrices(List<SymbolDataFieldUpdates> updates) { moCallback.DataFieldsChanged(updates); }

        public void PositionUpdated(PositionInfo position, bool notifyClients)
        {
            StorePosition(position, false);
        }

        #region Settings
        private IAsyncResult Save(string sKind, string sXml, AsyncCallback oCallback, object oAsyncState)
        {
            lock (moHost.Lock)
            {
                CheckLoggedIn();
                if (!moHost.Settings.ContainsKey(User.Name)) moHost.Settings[User.Name] = new Dictionary<string, string>();
                moHost.Settings[User.Name][sKind] = sXml;
            }
            return UserDirectory.Done(new LoadAccountResult { Succeeded = true, DataXML = sXml }, oCallback, oAsyncState);
        }

        /// <summary>The user's settings of that kind; nAccountID must be one of the user's accounts.</summary>
        private IAsyncResult Load(string sKind, int nAccountID, AsyncCallback oCallback, object oAsyncState)
        {
            string sXml = null;
            lock (moHost.Lock)
            {
                CheckLoggedIn();
                if (!User.Accounts.Any(a => a.Id == nAccountID))
                    throw new FaultException("Account " + nAccountID + " is not the user's.");
                Dictionary<string, string> settings;
                if (moHost.Settings.TryGetValue(User.Name, out settings)) settings.TryGetValue(sKind, out sXml);
            }
            return UserDirectory.Done(new LoadAccountResult { Succeeded = true, DataXML = sXml }, oCallback, oAsyncState);
        }

        private static LoadAccountResult Loaded(IAsyncResult oResult)
        {
            return UserDirectory.Data<LoadAccountResult>(oResult);
        }

        public IAsyncResult BeginSaveConnectionSettings(string connectionXml, AsyncCallback oCallback, object oAsyncState) { return Save("ConnectionSettings", connectionXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSaveConnectionSettings(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginSaveTradeSettings(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return Save("TradeSettings", settingsXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSaveTradeSettings(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginSaveAccountVersion(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return Save("AccountVersion", settingsXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSaveAccountVersion(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginSaveLastCloseUnmanaged(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return Save("LastCloseUnmanaged", settingsXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSaveLastCloseUnmanaged(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginSaveLastReport(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return Save("LastReport", settingsXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSaveLastReport(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginSavePreferences(string settingsXml, AsyncCallback oCallback, object oAsyncState) { return Save("Preferences", settingsXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSavePreferences(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginSaveBrokerLink(string brokerLinkXml, AsyncCallback oCallback, object oAsyncState) { return Save("BrokerLink", brokerLinkXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSaveBrokerLink(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginSaveConnectionStatus(string statusXml, AsyncCallback oCallback, object oAsyncState) { return Save("ConnectionStatus", statusXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSaveConnectionStatus(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginSaveTradeStatus(string statusXml, AsyncCallback oCallback, object oAsyncState) { return Save("TradeStatus", statusXml, oCallback, oAsyncState); }
        public LoadAccountResult EndSaveTradeStatus(IAsyncResult oResult) { return Loaded(oResult); }

        /// <summary>The connection settings of sUserID, which must be the logged-in user.</summary>
        public IAsyncResult BeginLoadConnectionSettings(string sUserID, AsyncCallback oCallback, object oAsyncState)
        {
            CheckLoggedIn();
            if (!string.Equals(sUserID, User.Name, StringComparison.OrdinalIgnoreCase))
                throw new FaultException("User " + sUserID + " is not logged in here.");
            return Load("ConnectionSettings", User.Accounts[0].Id, oCallback, oAsyncState);
        }

        public LoadAccountResult EndLoadConnectionSettings(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginLoadTradeSettings(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return Load("TradeSettings", nAccountID, oCallback, oAsyncState); }
        public LoadAccountResult EndLoadTradeSettings(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginLoadPreferences(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return Load("Preferences", nAccountID, oCallback, oAsyncState); }
        public LoadAccountResult EndLoadPreferences(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginLoadBrokerLink(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return Load("BrokerLink", nAccountID, oCallback, oAsyncState); }
        public LoadAccountResult EndLoadBrokerLink(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginLoadTradeStatus(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return Load("TradeStatus", nAccountID, oCallback, oAsyncState); }
        public LoadAccountResult EndLoadTradeStatus(IAsyncResult oResult) { return Loaded(oResult); }

        public IAsyncResult BeginUpdateBrokerInfo(string brokerInfoXml, AsyncCallback oCallback, object oAsyncState)
        {
            Save("BrokerInfo", brokerInfoXml, null, null);
            return UserDirectory.Done(new UpdateBrokerInfoResult { Succeeded = true }, oCallback, oAsyncState);
        }

        public UpdateBrokerInfoResult EndUpdateBrokerInfo(IAsyncResult oResult) { return UserDirectory.Data<UpdateBrokerInfoResult>(oResult); }
        #endregion

        #region Trade records
        /// <summary>Adds an XML item to the user's record of that kind, or (bDelete) takes the same item away.</summary>
        private IAsyncResult Record(string sKind, string sXml, bool bDelete, AsyncCallback oCallback, object oAsyncState)
        {
            lock (moHost.Lock)
            {
                CheckLoggedIn();
                if (!moHost.Records.ContainsKey(User.Name)) moHost.Records[User.Name] = new Dictionary<string, List<string>>();
                if (!moHost.Records[User.Name].ContainsKey(sKind)) moHost.Records[User.Name][sKind] = new List<string>();
                List<string> items = moHost.Records[User.Name][sKind];
                if (!bDelete) items.Add(sXml);
                else if (!items.Remove(sXml)) throw new FaultException("No such item in " + sKind + ".");
            }
            return UserDirectory.Done(Ok(), oCallback, oAsyncState);
        }

        /// <summary>The record of that kind as one element holding its items.</summary>
        private IAsyncResult LoadRecord(string sKind, int nAccountID, AsyncCallback oCallback, object oAsyncState)
        {
            List<string> items = new List<string>();
            lock (moHost.Lock)
            {
                CheckLoggedIn();
                if (!User.Accounts.Any(a => a.Id == nAccountID))
                    throw new FaultException("Account " + nAccountID + " is not the user's.");
                Dictionary<string, List<string>> records;
                if (moHost.Records.TryGetValue(User.Name, out records) && records.ContainsKey(sKind)) items.AddRange(records[sKind]);
            }
            return UserDirectory.Done(new LoadAccountResult { Succeeded = true, DataXML = "<" + sKind + ">" + string.Concat(items) + "</" + sKind + ">" }, oCallback, oAsyncState);
        }

        private static CyveVoResult Recorded(IAsyncResult oResult)
        {
            return UserDirectory.Data<CyveVoResult>(oResult);
        }

        public IAsyncResult BeginSaveTradeHistory(string historyXml, AsyncCallback oCallback, object oAsyncState) { return Record("TradeHistory", historyXml, false, oCallback, oAsyncState); }
        public CyveVoResult EndSaveTradeHistory(IAsyncResult oResult) { return Recorded(oResult); }
        public IAsyncResult BeginTrackExecutedOrder(string orderXml, AsyncCallback oCallback, object oAsyncState) { return Record("TradeHistory", orderXml, false, oCallback, oAsyncState); }
        public CyveVoResult EndTrackExecutedOrder(IAsyncResult oResult) { return Recorded(oResult); }
        public IAsyncResult BeginDeleteTradeHistory(string historyXml, AsyncCallback oCallback, object oAsyncState) { return Record("TradeHistory", historyXml, true, oCallback, oAsyncState); }
        public CyveVoResult EndDeleteTradeHistory(IAsyncResult oResult) { return Recorded(oResult); }
        public IAsyncResult BeginSaveClosedTrade(string tradeXml, AsyncCallback oCallback, object oAsyncState) { return Record("ClosedTrades", tradeXml, false, oCallback, oAsyncState); }
        public CyveVoResult EndSaveClosedTrade(IAsyncResult oResult) { return Recorded(oResult); }
        public IAsyncResult BeginTrackClosedTrade(string orderXml, AsyncCallback oCallback, object oAsyncState) { return Record("ClosedTrades", orderXml, false, oCallback, oAsyncState); }
        public CyveVoResult EndTrackClosedTrade(IAsyncResult oResult) { return Recorded(oResult); }
        public IAsyncResult BeginDeleteClosedTrade(string historyXml, AsyncCallback oCallback, object oAsyncState) { return Record("ClosedTrades", historyXml, true, oCallback, oAsyncState); }
        public CyveVoResult EndDeleteClosedTrade(IAsyncResult oResult) { return Recorded(oResult); }
        public IAsyncResult BeginLoadTradeHistory(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return LoadRecord("TradeHistory", nAccountID, oCallback, oAsyncState); }
        public LoadAccountResult EndLoadTradeHistory(IAsyncResult oResult) { return Loaded(oResult); }
        public IAsyncResult BeginLoadClosedTrades(int nAccountID, AsyncCallback oCallback, object oAsyncState) { return LoadRecord("ClosedTrades", nAccountID, oCallback, oAsyncState); }
        public LoadAccountResult EndLoadClosedTrades(IAsyncResult oResult) { return Loaded(oResult); }
        #endregion
    }
}
