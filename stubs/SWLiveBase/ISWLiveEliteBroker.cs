// Stand-in for SWLiveBase, the contract library of the SWLive live-trading service, which can't be had:
// the duplex Elite broker contract that EvveRen's CSWLiveEliteBrokerChannel opens, and its callback, which
// tells every session subscribed to an account of each change of that account's orders.
using System.ServiceModel;

namespace SWLiveBase
{
	[ServiceContract(Namespace = "urn:SWLiveBase", SessionMode = SessionMode.Required, CallbackContract = typeof(ISWLiveEliteBrokerCallback))]
	public interface ISWLiveEliteBroker
	{
		/// <summary>The session is told, through its callback, of every change of the account's orders.</summary>
		[OperationContract]
		bool Subscribe(string sAccount);

		/// <summary>Places an order for the account; returns its ID.</summary>
		[OperationContract]
		long PlaceOrder(string sAccount, string sSymbol, double fQuantity);

		/// <summary>Cancels an order that is still working; False if there is none with that ID.</summary>
		[OperationContract]
		bool CancelOrder(long lOrderID);
	}

	public interface ISWLiveEliteBrokerCallback
	{
		[OperationContract(IsOneWay = true)]
		void OrderStatusChanged(long lOrderID, string sAccount, string sSymbol, string sStatus);
	}
}
