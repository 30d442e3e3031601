// Stand-in for the SWLive live-trading service's Elite broker server, which can't be had: hosts the
// SWLiveBase contract (ISWLiveEliteBroker with its callback) over net.tcp on 127.0.0.1. It keeps the
// orders and the sessions subscribed to each account in memory; each change of an order is called back
// to every session subscribed to its account.
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using SWLiveBase;

namespace SWLiveServer
{
	public class SWLiveOrder
	{
		public long ID;
		public string Account;
		public string Symbol;
		public double Quantity;
		public string Status;
	}

	public class SWLiveEliteBrokerHost : IDisposable
	{
		public readonly object Lock = new object();
		public readonly Dictionary<long, SWLiveOrder> Orders = new Dictionary<long, SWLiveOrder>();
		public readonly List<SWLiveEliteBrokerService> Sessions = new List<SWLiveEliteBrokerService>();
		private long mlNextOrderID = 1;
		private ServiceHost moHost;

		public static SWLiveEliteBrokerHost Current { get; private set; }

		public string Address { get; private set; }

		public static NetTcpBinding Binding()
		{
			return new NetTcpBinding(SecurityMode.None);
		}

		public void Start(int nPort)
		{
			Current = this;
			Address = "net.tcp://127.0.0.1:" + nPort + "/SWLive/EliteBroker";
			moHost = new ServiceHost(typeof(SWLiveEliteBrokerService));
			moHost.AddServiceEndpoint(typeof(ISWLiveEliteBroker), Binding(), Address);
			moHost.Open();
		}

		public long PlaceOrder(string sAccount, string sSymbol, double fQuantity)
		{
			SWLiveOrder order;
			lock (Lock)
			{
				order = new SWLiveOrder { ID = mlNextOrderID++, Account = sAccount, Symbol = sSymbol, Quantity = fQuantity, Status = "Working" };
				Orders.Add(order.ID, order);
			}
			Notify(order);
			return order.ID;
		}

		public bool CancelOrder(long lOrderID)
		{
			SWLiveOrder order;
			lock (Lock)
			{
				if (!Orders.TryGetValue(lOrderID, out order) || order.Status != "Working") return false;
				order.Status = "Cancelled";
			}
			Notify(order);
			return true;
		}

		private void Notify(SWLiveOrder order)
		{
			SWLiveEliteBrokerService[] aoSessions;
			lock (Lock)
			{
				aoSessions = Sessions.Where(s => s.Accounts.Contains(order.Account, StringComparer.OrdinalIgnoreCase)).ToArray();
			}
			foreach (SWLiveEliteBrokerService session in aoSessions)
			{
				try
				{
					session.Callback.OrderStatusChanged(order.ID, order.Account, order.Symbol, order.Status);
				}
				catch (CommunicationException)
				{
					lock (Lock) Sessions.Remove(session);
				}
				catch (TimeoutException)
				{
					lock (Lock) Sessions.Remove(session);
				}
			}
		}

		public void Dispose()
		{
			if (moHost != null)
			{
				try { moHost.Close(TimeSpan.FromSeconds(2)); } catch (Exception) { moHost.Abort(); }
				moHost = null;
			}
		}
	}

	[ServiceBehavior(InstanceContextMode = InstanceContextMode.PerSession, ConcurrencyMode = ConcurrencyMode.Multiple, IncludeExceptionDetailInFaults = true)]
	public class SWLiveEliteBrokerService : ISWLiveEliteBroker
	{
		public readonly List<string> Accounts = new List<string>();
		public ISWLiveEliteBrokerCallback Callback { get; private set; }

		public bool Subscribe(string sAccount)
		{
			SWLiveEliteBrokerHost host = SWLiveEliteBrokerHost.Current;
			Callback = OperationContext.Current.GetCallbackChannel<ISWLiveEliteBrokerCallback>();
			lock (host.Lock)
			{
				if (!Accounts.Contains(sAccount, StringComparer.OrdinalIgnoreCase)) Accounts.Add(sAccount);
				if (!host.Sessions.Contains(this)) host.Sessions.Add(this);
			}
			return true;
		}

		public long PlaceOrder(string sAccount, string sSymbol, double fQuantity)
		{
			return SWLiveEliteBrokerHost.Current.PlaceOrder(sAccount, sSymbol, fQuantity);
		}

		public bool CancelOrder(long lOrderID)
		{
			return SWLiveEliteBrokerHost.Current.CancelOrder(lOrderID);
		}
	}
}
