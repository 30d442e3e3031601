// Stand-in for the vendor's servers (StrategyRunner, CyveVo): the users, their accounts and the
// strategies that the stand-in servers share, the login check, and the completed async results of
// the contracts' Begin/End pairs.
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Xml;
using StrategyRunner;
using TELDAREL;

namespace StrategyRunnerServer
{
    public class ServerUser
    {
        public string Name;
        public string Password;
        public int CustNum;
        public List<AccountInfo> Accounts = new List<AccountInfo>();
    }

    public class UserDirectory
    {
        public readonly object Lock = new object();
        public readonly Dictionary<string, ServerUser> Users = new Dictionary<string, ServerUser>(StringComparer.OrdinalIgnoreCase);
        public readonly Dictionary<int, ServerStrategy> Strategies = new Dictionary<int, ServerStrategy>();
        /// <summary>The last price seen for each symbol key.</summary>
        public readonly Dictionary<string, decimal> LastPrices = new Dictionary<string, decimal>();

        /// <summary>Reads the users and strategies (see StrategyRunnerServer.xml).</summary>
        public void Load(string sXml)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXml);
            lock (Lock)
            {
                foreach (XmlElement xStrategy in xDoc.SelectNodes("/StrategyRunnerServer/Strategy"))
                {
                    StrategyInfo info = new StrategyInfo(int.Parse(xStrategy.GetAttribute("Id")), xStrategy.GetAttribute("Name"), xStrategy.GetAttribute("ShortName"));
                    Strategies[info.Id] = new ServerStrategy { Info = info, Owner = xStrategy.GetAttribute("Owner") };
                }
                foreach (XmlElement xUser in xDoc.SelectNodes("/StrategyRunnerServer/User"))
                {
                    ServerUser user = new ServerUser { Name = xUser.GetAttribute("Name"), Password = xUser.GetAttribute("Password"), CustNum = int.Parse(xUser.GetAttribute("CustNum")) };
                    foreach (XmlElement xAccount in xUser.SelectNodes("Account"))
                    {
                        AccountInfo account = new AccountInfo(int.Parse(xAccount.GetAttribute("Id")), xAccount.GetAttribute("Name"), double.Parse(xAccount.GetAttribute("MaxBPPercent"), System.Globalization.CultureInfo.InvariantCulture));
                        foreach (string sId in xAccount.GetAttribute("Strategies").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                            account.Strategies.Add(Strategies[int.Parse(sId)].Info);
                        user.Accounts.Add(account);
                    }
                    Users[user.Name] = user;
                }
            }
        }

        /// <summary>
        /// The user whose name and password the client sent (both triple-DES encrypted, as
        /// modCommGlobal.EncryptTripleDES gives them); a FaultException for any other.
        /// </summary>
        public ServerUser Authenticate(byte[] anNirvanaID, byte[] anPassword, string sUserName)
        {
            ServerUser user;
            lock (Lock)
            {
                if (!Users.TryGetValue(sUserName ?? string.Empty, out user) ||
                    !SameBytes(anNirvanaID, modCommGlobal.EncryptTripleDES(user.Name)) ||
                    !SameBytes(anPassword, modCommGlobal.EncryptTripleDES(user.Password)))
                    throw new FaultException("Invalid user or password.");
            }
            return user;
        }

        /// <summary>
        /// A strategy of the user's accounts (owned or subscribed); bOwned asks for one the user
        /// publishes. A FaultException when there is no user logged in, or the user may not.
        /// </summary>
        public ServerStrategy UserStrategy(ServerUser user, int nStrategyId, bool bOwned)
        {
            if (user == null) throw new FaultException("Not logged in.");
            ServerStrategy strategy;
            if (!Strategies.TryGetValue(nStrategyId, out strategy) || !user.Accounts.Any(a => a.ContainsStrategy(nStrategyId)))
                throw new FaultException("The account is not entitled to strategy " + nStrategyId + ".");
            if (bOwned && !string.Equals(strategy.Owner, user.Name, StringComparison.OrdinalIgnoreCase))
                throw new FaultException("The account does not own strategy " + nStrategyId + ".");
            return strategy;
        }

        /// <summary>The last price of each symbol, 0 where none has been seen.</summary>
        public decimal[] LastPrice(SymbolInfo[] symbols)
        {
            lock (Lock)
                return symbols.Select(s => { decimal price; LastPrices.TryGetValue(s.Key, out price); return price; }).ToArray();
        }

        /// <summary>Adds the symbols to a session's interests; returns the prices already known.</summary>
        public List<SymbolDataFieldUpdates> AddInterest(HashSet<string> interests, List<SymbolInfo> symbols)
        {
            List<SymbolDataFieldUpdates> updates = new List<SymbolDataFieldUpdates>();
            lock (Lock)
            {
                foreach (SymbolInfo symbol in symbols)
                {
                    interests.Add(symbol.Key);
                    decimal price;
                    if (LastPrices.TryGetValue(symbol.Key, out price)) updates.Add(PriceUpdate(symbol, price));
                }
            }
            return updates;
        }

        public static SymbolDataFieldUpdates PriceUpdate(SymbolInfo symbol, decimal price)
        {
            SymbolDataFieldUpdates update = new SymbolDataFieldUpdates(symbol, 1);
            update.FieldUpdates.Add(new DataFieldUpdate(enuFieldId.enuLast, price));
            return update;
        }

        private static bool SameBytes(byte[] a, byte[] b)
        {
            return a != null && b != null && a.SequenceEqual(b);
        }

        /// <summary>
        /// Opens a duplex net.tcp service (no security, room for big messages, one message sent at a
        /// time) on its address.
        /// </summary>
        public static ServiceHost OpenService(Type service, Type contract, string sAddress)
        {
            NetTcpBinding binding = new NetTcpBinding(SecurityMode.None);
            binding.MaxReceivedMessageSize = 16 * 1024 * 1024;
            binding.ReaderQuotas.MaxArrayLength = 16 * 1024 * 1024;
            binding.ReaderQuotas.MaxStringContentLength = 16 * 1024 * 1024;
            CustomBinding oneSendAtATime = new CustomBinding(binding);
            oneSendAtATime.Elements.Insert(oneSendAtATime.Elements.Count - 1, new OneSendAtATimeBindingElement());
            ServiceHost host = new ServiceHost(service);
            host.AddServiceEndpoint(contract, oneSendAtATime, sAddress);
            host.Open();
            // Mono's ServiceHost.Open leaves an ambient transaction on the calling thread, which
            // the caller's database connections would then enlist in.
            System.Transactions.Transaction.Current = null;
            return host;
        }

        /// <summary>A Begin call's result, completed at once (with StrategyRunner's TELDARELAsyncResult).</summary>
        public static IAsyncResult Done<T>(T data, AsyncCallback callback, object state)
        {
            TELDARELAsyncResult<T> result = new TELDARELAsyncResult<T>(data, state, callback);
            result.CompletedSynchronously = true;
            result.SignalCompletion();
            result.InvokeCallback();
            return result;
        }

        public static T Data<T>(IAsyncResult result)
        {
            return ((TELDARELAsyncResult<T>)result).Data;
        }
    }
}
