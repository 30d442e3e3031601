// The order-client library's event interfaces, as the type-library import gives them beside the event
// provider: the outgoing (source) dispinterface that the library calls on each advised sink, the .NET event
// interface that the provider implements, one delegate per event, and the sink helper that the provider
// advises for each attached handler.
using System;
using System.Runtime.InteropServices;

namespace TordeRex
{
	/// <summary>The order client's outgoing interface: the library calls these on every advised sink.</summary>
	[ComImport, Guid("08A3886E-798F-4F9D-9130-871326590FE7"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface _IMiroliaOrderClientEvents
	{
		/// <summary>
		/// The library calls these through IDispatch by the number in DispId, not by method name,
		/// so each number must stay as the library's type library gives it; a changed or swapped
		/// number sends that event to another method or to none, while a renamed method still
		/// receives it.
		/// </summary>
		[DispId(1)] void OnConnect();
		[DispId(2)] void OnClose();
		[DispId(3)] void OnLogonSucceed();
		/// <summary>
		/// Event arguments arrive typed only as object, so a handler has to cast the order or use
		/// late binding to read it, and nothing here checks what was passed.
		/// </summary>
		[DispId(4)] void OnSubmit(object order);
		[DispId(5)] void OnAcknowledge(object order);
		[DispId(6)] void OnExecute(object order);
		[DispId(7)] void OnRemove(object order);
		[DispId(8)] void OnHistoryAdded(object history);
		[DispId(9)] void OnPositionAdded(object position);
		[DispId(10)] void OnPositionUpdated(object position);
		[DispId(11)] void OnBalanceUpdate(object account);
		[DispId(12)] void OnDefaultAccountChanged(object account);
		[DispId(13)] void OnAccountLoading(object account);
		[DispId(14)] void OnAccountLoaded(object account);
		[DispId(15)] void OnCancelPlaced(object order);
		[DispId(16)] void OnReplacePlaced(object order);
		/// <summary>
		/// For the two-argument events the order comes first and the reason second, and the
		/// delegate and the sink helper's method keep that same parameter order.
		/// </summary>
		[DispId(17)] void OnReplaceRejected(object order, string reason);
		[DispId(18)] void OnCancelRejected(object order, string reason);
		[DispId(19)] void OnAccountUnavailable(object account);
		[DispId(20)] void OnPositionStrategyGroupAdded(object group);
		[DispId(21)] void OnPositionStrategyGroupUpdated(object group);
		[DispId(22)] void OnPositionStrategyGroupRemoved(object group);
		[DispId(23)] void OnJournalSubmit(object order);
		/// <summary>
		/// The sink helper below implements every one of these twenty-four methods, so an event
		/// added here also needs a method there, or the helper no longer compiles.
		/// </summary>
		[DispId(24)] void OnBeforeAccountsReload();
	}

	/// <summary>
	/// Each delegate has the same parameters as the interface method it is named after, and the
	/// sink helper invokes it with the arguments it received, so changing one signature means
	/// changing the method, the field and the event together.
	/// </summary>
	public delegate void _IMiroliaOrderClientEvents_OnConnectEventHandler();
	public delegate void _IMiroliaOrderClientEvents_OnCloseEventHandler();
	public delegate void _IMiroliaOrderClientEvents_OnLogonSucceedEventHandler();
	/// <summary>
	/// A handler of this type gets the order object exactly as the library passed it to the sink.
	/// </summary>
	public delegate void _IMiroliaOrderClientEvents_OnSubmitEventHandler(object order);
	public delegate void _IMiroliaOrderClientEvents_OnAcknowledgeEventHandler(object order);
	public delegate void _IMiroliaOrderClientEvents_OnExecuteEventHandler(object order);
	public delegate void _IMiroliaOrderClientEvents_OnRemoveEventHandler(object order);
	public delegate void _IMiroliaOrderClientEvents_OnHistoryAddedEventHandler(object history);
	public delegate void _IMiroliaOrderClientEvents_OnPositionAddedEventHandler(object position);
	public delegate void _IMiroliaOrderClientEvents_OnPositionUpdatedEventHandler(object position);
	public delegate void _IMiroliaOrderClientEvents_OnBalanceUpdateEventHandler(object account);
	public delegate void _IMiroliaOrderClientEvents_OnDefaultAccountChangedEventHandler(object account);
	public delegate void _IMiroliaOrderClientEvents_OnAccountLoadingEventHandler(object account);
	public delegate void _IMiroliaOrderClientEvents_OnAccountLoadedEventHandler(object account);
	public delegate void _IMiroliaOrderClientEvents_OnCancelPlacedEventHandler(object order);
	public delegate void _IMiroliaOrderClientEvents_OnReplacePlacedEventHandler(object order);
	/// <summary>
	/// Handlers of the two rejection events get the reason string just as the library sent it;
	/// nothing here replaces a null or empty reason.
	/// </summary>
	public delegate void _IMiroliaOrderClientEvents_OnReplaceRejectedEventHandler(object order, string reason);
	public delegate void _IMiroliaOrderClientEvents_OnCancelRejectedEventHandler(object order, string reason);
	public delegate void _IMiroliaOrderClientEvents_OnAccountUnavailableEventHandler(object account);
	public delegate void _IMiroliaOrderClientEvents_OnPositionStrategyGroupAddedEventHandler(object group);
	public delegate void _IMiroliaOrderClientEvents_OnPositionStrategyGroupUpdatedEventHandler(object group);
	public delegate void _IMiroliaOrderClientEvents_OnPositionStrategyGroupRemovedEventHandler(object group);
	public delegate void _IMiroliaOrderClientEvents_OnJournalSubmitEventHandler(object order);
	/// <summary>
	/// Like the connect, close and logon delegates, this one takes no arguments, matching the
	/// parameterless method with DispId 24.
	/// </summary>
	public delegate void _IMiroliaOrderClientEvents_OnBeforeAccountsReloadEventHandler();

	/// <summary>The order client's events as .NET events; _IMiroliaOrderClientEvents_EventProvider implements it.</summary>
	[ComVisible(false), ComEventInterface(typeof(_IMiroliaOrderClientEvents), typeof(_IMiroliaOrderClientEvents_EventProvider))]
	public interface _IMiroliaOrderClientEvents_Event
	{
		/// <summary>
		/// The names and delegate types of these events line up one to one with the source
		/// interface's methods and with the delegates above, which is how the ComEventInterface
		/// attribute pairs an event with the source method it stands for.
		/// </summary>
		event _IMiroliaOrderClientEvents_OnConnectEventHandler OnConnect;
		event _IMiroliaOrderClientEvents_OnCloseEventHandler OnClose;
		event _IMiroliaOrderClientEvents_OnLogonSucceedEventHandler OnLogonSucceed;
		event _IMiroliaOrderClientEvents_OnSubmitEventHandler OnSubmit;
		event _IMiroliaOrderClientEvents_OnAcknowledgeEventHandler OnAcknowledge;
		event _IMiroliaOrderClientEvents_OnExecuteEventHandler OnExecute;
		event _IMiroliaOrderClientEvents_OnRemoveEventHandler OnRemove;
		event _IMiroliaOrderClientEvents_OnHistoryAddedEventHandler OnHistoryAdded;
		event _IMiroliaOrderClientEvents_OnPositionAddedEventHandler OnPositionAdded;
		event _IMiroliaOrderClientEvents_OnPositionUpdatedEventHandler OnPositionUpdated;
		event _IMiroliaOrderClientEvents_OnBalanceUpdateEventHandler OnBalanceUpdate;
		event _IMiroliaOrderClientEvents_OnDefaultAccountChangedEventHandler OnDefaultAccountChanged;
		event _IMiroliaOrderClientEvents_OnAccountLoadingEventHandler OnAccountLoading;
		event _IMiroliaOrderClientEvents_OnAccountLoadedEventHandler OnAccountLoaded;
		event _IMiroliaOrderClientEvents_OnCancelPlacedEventHandler OnCancelPlaced;
		event _IMiroliaOrderClientEvents_OnReplacePlacedEventHandler OnReplacePlaced;
		event _IMiroliaOrderClientEvents_OnReplaceRejectedEventHandler OnReplaceRejected;
		event _IMiroliaOrderClientEvents_OnCancelRejectedEventHandler OnCancelRejected;
		event _IMiroliaOrderClientEvents_OnAccountUnavailableEventHandler OnAccountUnavailable;
		event _IMiroliaOrderClientEvents_OnPositionStrategyGroupAddedEventHandler OnPositionStrategyGroupAdded;
		event _IMiroliaOrderClientEvents_OnPositionStrategyGroupUpdatedEventHandler OnPositionStrategyGroupUpdated;
		event _IMiroliaOrderClientEvents_OnPositionStrategyGroupRemovedEventHandler OnPositionStrategyGroupRemoved;
		event _IMiroliaOrderClientEvents_OnJournalSubmitEventHandler OnJournalSubmit;
		/// <summary>
		/// The provider implements each of these explicitly, so a new event here needs an add and
		/// remove accessor there as well.
		/// </summary>
		event _IMiroliaOrderClientEvents_OnBeforeAccountsReloadEventHandler OnBeforeAccountsReload;
	}

	/// <summary>
	/// The sink that the event provider advises for one attached handler: only the slot of that handler's
	/// event is set, and each call from the library is passed on to the slot when it is set.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _IMiroliaOrderClientEvents_SinkHelper : _IMiroliaOrderClientEvents
	{
		/// <summary>
		/// The cookie that the connection point returned when this sink was advised; the provider's
		/// Finalize passes it to Unadvise, so it must stay unchanged while the sink is attached.
		/// </summary>
		public int m_dwCookie;
		/// <summary>
		/// A slot left null means this sink ignores that event; a slot holds a delegate that may
		/// itself combine several handlers, and all of them run, in order, on each call.
		/// </summary>
		public _IMiroliaOrderClientEvents_OnConnectEventHandler m_OnConnectDelegate;
		public _IMiroliaOrderClientEvents_OnCloseEventHandler m_OnCloseDelegate;
		public _IMiroliaOrderClientEvents_OnLogonSucceedEventHandler m_OnLogonSucceedDelegate;
		public _IMiroliaOrderClientEvents_OnSubmitEventHandler m_OnSubmitDelegate;
		public _IMiroliaOrderClientEvents_OnAcknowledgeEventHandler m_OnAcknowledgeDelegate;
		public _IMiroliaOrderClientEvents_OnExecuteEventHandler m_OnExecuteDelegate;
		public _IMiroliaOrderClientEvents_OnRemoveEventHandler m_OnRemoveDelegate;
		public _IMiroliaOrderClientEvents_OnHistoryAddedEventHandler m_OnHistoryAddedDelegate;
		public _IMiroliaOrderClientEvents_OnPositionAddedEventHandler m_OnPositionAddedDelegate;
		public _IMiroliaOrderClientEvents_OnPositionUpdatedEventHandler m_OnPositionUpdatedDelegate;
		public _IMiroliaOrderClientEvents_OnBalanceUpdateEventHandler m_OnBalanceUpdateDelegate;
		public _IMiroliaOrderClientEvents_OnDefaultAccountChangedEventHandler m_OnDefaultAccountChangedDelegate;
		public _IMiroliaOrderClientEvents_OnAccountLoadingEventHandler m_OnAccountLoadingDelegate;
		public _IMiroliaOrderClientEvents_OnAccountLoadedEventHandler m_OnAccountLoadedDelegate;
		public _IMiroliaOrderClientEvents_OnCancelPlacedEventHandler m_OnCancelPlacedDelegate;
		public _IMiroliaOrderClientEvents_OnReplacePlacedEventHandler m_OnReplacePlacedDelegate;
		public _IMiroliaOrderClientEvents_OnReplaceRejectedEventHandler m_OnReplaceRejectedDelegate;
		public _IMiroliaOrderClientEvents_OnCancelRejectedEventHandler m_OnCancelRejectedDelegate;
		public _IMiroliaOrderClientEvents_OnAccountUnavailableEventHandler m_OnAccountUnavailableDelegate;
		public _IMiroliaOrderClientEvents_OnPositionStrategyGroupAddedEventHandler m_OnPositionStrategyGroupAddedDelegate;
		public _IMiroliaOrderClientEvents_OnPositionStrategyGroupUpdatedEventHandler m_OnPositionStrategyGroupUpdatedDelegate;
		public _IMiroliaOrderClientEvents_OnPositionStrategyGroupRemovedEventHandler m_OnPositionStrategyGroupRemovedDelegate;
		public _IMiroliaOrderClientEvents_OnJournalSubmitEventHandler m_OnJournalSubmitDelegate;
		public _IMiroliaOrderClientEvents_OnBeforeAccountsReloadEventHandler m_OnBeforeAccountsReloadDelegate;

		/// <summary>
		/// The constructor is internal, so sinks can be created only inside this assembly and never
		/// by code that uses it.
		/// </summary>
		internal _IMiroliaOrderClientEvents_SinkHelper()
		{
		}

		/// <summary>
		/// Each method here is where the library's IDispatch call lands; the handler runs inside
		/// that call, so the library's call does not return until every handler in the slot has
		/// returned.
		/// </summary>
		public void OnConnect()
		{
			// A sink is advised for one handler yet receives every event of the source interface,
			// so most calls find their slot null; without this check each of those calls would
			// throw NullReferenceException back into the library.
			if (m_OnConnectDelegate != null)
			{
				// An exception thrown by a handler is not caught here and leaves through this call
				// into the library.
				m_OnConnectDelegate();
			}
		}
		public void OnClose()
		{
			if (m_OnCloseDelegate != null)
			{
				m_OnCloseDelegate();
			}
		}
		public void OnLogonSucceed()
		{
			if (m_OnLogonSucceedDelegate != null)
			{
				m_OnLogonSucceedDelegate();
			}
		}
		/// <summary>
		/// From here on the methods with an argument pass it on untouched; the sink neither reads
		/// nor converts the object.
		/// </summary>
		public void OnSubmit(object order)
		{
			if (m_OnSubmitDelegate != null)
			{
				m_OnSubmitDelegate(order);
			}
		}
		public void OnAcknowledge(object order)
		{
			if (m_OnAcknowledgeDelegate != null)
			{
				m_OnAcknowledgeDelegate(order);
			}
		}
		public void OnExecute(object order)
		{
			if (m_OnExecuteDelegate != null)
			{
				m_OnExecuteDelegate(order);
			}
		}
		public void OnRemove(object order)
		{
			if (m_OnRemoveDelegate != null)
			{
				m_OnRemoveDelegate(order);
			}
		}
		public void OnHistoryAdded(object history)
		{
			if (m_OnHistoryAddedDelegate != null)
			{
				m_OnHistoryAddedDelegate(history);
			}
		}
		public void OnPositionAdded(object position)
		{
			if (m_OnPositionAddedDelegate != null)
			{
				m_OnPositionAddedDelegate(position);
			}
		}
		public void OnPositionUpdated(object position)
		{
			if (m_OnPositionUpdatedDelegate != null)
			{
				m_OnPositionUpdatedDelegate(position);
			}
		}
		public void OnBalanceUpdate(object account)
		{
			if (m_OnBalanceUpdateDelegate != null)
			{
				m_OnBalanceUpdateDelegate(account);
			}
		}
		public void OnDefaultAccountChanged(object account)
		{
			if (m_OnDefaultAccountChangedDelegate != null)
			{
				m_OnDefaultAccountChangedDelegate(account);
			}
		}
		public void OnAccountLoading(object account)
		{
			if (m_OnAccountLoadingDelegate != null)
			{
				m_OnAccountLoadingDelegate(account);
			}
		}
		public void OnAccountLoaded(object account)
		{
			if (m_OnAccountLoadedDelegate != null)
			{
				m_OnAccountLoadedDelegate(account);
			}
		}
		public void OnCancelPlaced(object order)
		{
			if (m_OnCancelPlacedDelegate != null)
			{
				m_OnCancelPlacedDelegate(order);
			}
		}
		public void OnReplacePlaced(object order)
		{
			if (m_OnReplacePlacedDelegate != null)
			{
				m_OnReplacePlacedDelegate(order);
			}
		}
		/// <summary>
		/// Both arguments are passed on in the order received, matching the delegate's parameters.
		/// </summary>
		public void OnReplaceRejected(object order, string reason)
		{
			if (m_OnReplaceRejectedDelegate != null)
			{
				m_OnReplaceRejectedDelegate(order, reason);
			}
		}
		public void OnCancelRejected(object order, string reason)
		{
			if (m_OnCancelRejectedDelegate != null)
			{
				m_OnCancelRejectedDelegate(order, reason);
			}
		}
		public void OnAccountUnavailable(object account)
		{
			if (m_OnAccountUnavailableDelegate != null)
			{
				m_OnAccountUnavailableDelegate(account);
			}
		}
		/// <summary>
		/// The three strategy-group methods each pass the group only to their own slot, so an
		/// added, updated or removed group reaches only handlers of that exact event.
		/// </summary>
		public void OnPositionStrategyGroupAdded(object group)
		{
			if (m_OnPositionStrategyGroupAddedDelegate != null)
			{
				m_OnPositionStrategyGroupAddedDelegate(group);
			}
		}
		public void OnPositionStrategyGroupUpdated(object group)
		{
			if (m_OnPositionStrategyGroupUpdatedDelegate != null)
			{
				m_OnPositionStrategyGroupUpdatedDelegate(group);
			}
		}
		public void OnPositionStrategyGroupRemoved(object group)
		{
			if (m_OnPositionStrategyGroupRemovedDelegate != null)
			{
				m_OnPositionStrategyGroupRemovedDelegate(group);
			}
		}
		public void OnJournalSubmit(object order)
		{
			if (m_OnJournalSubmitDelegate != null)
			{
				m_OnJournalSubmitDelegate(order);
			}
		}
		/// <summary>
		/// The last method mirrors DispId 24; like the other argument-less ones it only calls its
		/// slot.
		/// </summary>
		public void OnBeforeAccountsReload()
		{
			if (m_OnBeforeAccountsReloadDelegate != null)
			{
				m_OnBeforeAccountsReloadDelegate();
			}
		}
	}
}
