// The second half of the type-library import's event provider: the .NET events of
// _IMiroliaOrderClientEvents_Event, each passed to the provider's add_/remove_ method, and the cleanup
// that Dispose runs.
using System;

namespace TordeRex
{
	internal sealed partial class _IMiroliaOrderClientEvents_EventProvider
	{
		/// <summary>
		/// These are explicit interface implementations, so the events can be attached or detached
		/// only through a _IMiroliaOrderClientEvents_Event reference, not through the provider's
		/// own type; the accessors themselves do nothing beyond handing the handler on.
		/// </summary>
		event _IMiroliaOrderClientEvents_OnConnectEventHandler _IMiroliaOrderClientEvents_Event.OnConnect
		{
			add { this.add_OnConnect(value); }
			remove { this.remove_OnConnect(value); }
		}
		event _IMiroliaOrderClientEvents_OnCloseEventHandler _IMiroliaOrderClientEvents_Event.OnClose
		{
			add { this.add_OnClose(value); }
			remove { this.remove_OnClose(value); }
		}
		event _IMiroliaOrderClientEvents_OnLogonSucceedEventHandler _IMiroliaOrderClientEvents_Event.OnLogonSucceed
		{
			add { this.add_OnLogonSucceed(value); }
			remove { this.remove_OnLogonSucceed(value); }
		}
		event _IMiroliaOrderClientEvents_OnSubmitEventHandler _IMiroliaOrderClientEvents_Event.OnSubmit
		{
			add { this.add_OnSubmit(value); }
			remove { this.remove_OnSubmit(value); }
		}
		event _IMiroliaOrderClientEvents_OnAcknowledgeEventHandler _IMiroliaOrderClientEvents_Event.OnAcknowledge
		{
			add { this.add_OnAcknowledge(value); }
			remove { this.remove_OnAcknowledge(value); }
		}
		event _IMiroliaOrderClientEvents_OnExecuteEventHandler _IMiroliaOrderClientEvents_Event.OnExecute
		{
			add { this.add_OnExecute(value); }
			remove { this.remove_OnExecute(value); }
		}
		event _IMiroliaOrderClientEvents_OnRemoveEventHandler _IMiroliaOrderClientEvents_Event.OnRemove
		{
			add { this.add_OnRemove(value); }
			remove { this.remove_OnRemove(value); }
		}
		event _IMiroliaOrderClientEvents_OnHistoryAddedEventHandler _IMiroliaOrderClientEvents_Event.OnHistoryAdded
		{
			add { this.add_OnHistoryAdded(value); }
			remove { this.remove_OnHistoryAdded(value); }
		}
		event _IMiroliaOrderClientEvents_OnPositionAddedEventHandler _IMiroliaOrderClientEvents_Event.OnPositionAdded
		{
			add { this.add_OnPositionAdded(value); }
			remove { this.remove_OnPositionAdded(value); }
		}
		event _IMiroliaOrderClientEvents_OnPositionUpdatedEventHandler _IMiroliaOrderClientEvents_Event.OnPositionUpdated
		{
			add { this.add_OnPositionUpdated(value); }
			remove { this.remove_OnPositionUpdated(value); }
		}
		event _IMiroliaOrderClientEvents_OnBalanceUpdateEventHandler _IMiroliaOrderClientEvents_Event.OnBalanceUpdate
		{
			add { this.add_OnBalanceUpdate(value); }
			remove { this.remove_OnBalanceUpdate(value); }
		}
		event _IMiroliaOrderClientEvents_OnDefaultAccountChangedEventHandler _IMiroliaOrderClientEvents_Event.OnDefaultAccountChanged
		{
			add { this.add_OnDefaultAccountChanged(value); }
			remove { this.remove_OnDefaultAccountChanged(value); }
		}
		event _IMiroliaOrderClientEvents_OnAccountLoadingEventHandler _IMiroliaOrderClientEvents_Event.OnAccountLoading
		{
			add { this.add_OnAccountLoading(value); }
			remove { this.remove_OnAccountLoading(value); }
		}
		event _IMiroliaOrderClientEvents_OnAccountLoadedEventHandler _IMiroliaOrderClientEvents_Event.OnAccountLoaded
		{
			add { this.add_OnAccountLoaded(value); }
			remove { this.remove_OnAccountLoaded(value); }
		}
		event _IMiroliaOrderClientEvents_OnCancelPlacedEventHandler _IMiroliaOrderClientEvents_Event.OnCancelPlaced
		{
			add { this.add_OnCancelPlaced(value); }
			remove { this.remove_OnCancelPlaced(value); }
		}
		event _IMiroliaOrderClientEvents_OnReplacePlacedEventHandler _IMiroliaOrderClientEvents_Event.OnReplacePlaced
		{
			add { this.add_OnReplacePlaced(value); }
			remove { this.remove_OnReplacePlaced(value); }
		}
		/// <summary>
		/// The accessors of the two-argument events are shaped like all the others; only the
		/// delegate type carries the second parameter.
		/// </summary>
		event _IMiroliaOrderClientEvents_OnReplaceRejectedEventHandler _IMiroliaOrderClientEvents_Event.OnReplaceRejected
		{
			add { this.add_OnReplaceRejected(value); }
			remove { this.remove_OnReplaceRejected(value); }
		}
		event _IMiroliaOrderClientEvents_OnCancelRejectedEventHandler _IMiroliaOrderClientEvents_Event.OnCancelRejected
		{
			add { this.add_OnCancelRejected(value); }
			remove { this.remove_OnCancelRejected(value); }
		}
		event _IMiroliaOrderClientEvents_OnAccountUnavailableEventHandler _IMiroliaOrderClientEvents_Event.OnAccountUnavailable
		{
			add { this.add_OnAccountUnavailable(value); }
			remove { this.remove_OnAccountUnavailable(value); }
		}
		event _IMiroliaOrderClientEvents_OnPositionStrategyGroupAddedEventHandler _IMiroliaOrderClientEvents_Event.OnPositionStrategyGroupAdded
		{
			add { this.add_OnPositionStrategyGroupAdded(value); }
			remove { this.remove_OnPositionStrategyGroupAdded(value); }
		}
		event _IMiroliaOrderClientEvents_OnPositionStrategyGroupUpdatedEventHandler _IMiroliaOrderClientEvents_Event.OnPositionStrategyGroupUpdated
		{
			add { this.add_OnPositionStrategyGroupUpdated(value); }
			remove { this.remove_OnPositionStrategyGroupUpdated(value); }
		}
		event _IMiroliaOrderClientEvents_OnPositionStrategyGroupRemovedEventHandler _IMiroliaOrderClientEvents_Event.OnPositionStrategyGroupRemoved
		{
			add { this.add_OnPositionStrategyGroupRemoved(value); }
			remove { this.remove_OnPositionStrategyGroupRemoved(value); }
		}
		event _IMiroliaOrderClientEvents_OnJournalSubmitEventHandler _IMiroliaOrderClientEvents_Event.OnJournalSubmit
		{
			add { this.add_OnJournalSubmit(value); }
			remove { this.remove_OnJournalSubmit(value); }
		}
		/// <summary>
		/// The last of the twenty-four accessor pairs, one per event of
		/// _IMiroliaOrderClientEvents_Event; an event missing here would leave the interface
		/// unimplemented and the class would not compile.
		/// </summary>
		event _IMiroliaOrderClientEvents_OnBeforeAccountsReloadEventHandler _IMiroliaOrderClientEvents_Event.OnBeforeAccountsReload
		{
			add { this.add_OnBeforeAccountsReload(value); }
			remove { this.remove_OnBeforeAccountsReload(value); }
		}

		/// <summary>Unadvises every sink still attached and releases the connection point.</summary>
#pragma warning disable CS0465
		private void Finalize()
#pragma warning restore CS0465
		{
			// lockTaken starts false and is set by Monitor.Enter only once the lock is held, so
			// the finally block exits the monitor only if it was really entered, even when Enter
			// is interrupted by an exception.
			bool lockTaken = false;
			try
			{
				// The provider object itself is the lock, so this cleanup runs one thread at a
				// time with any other code that locks the same instance.
				System.Threading.Monitor.Enter(this, ref lockTaken);
				// A null connection point means there is nothing to undo; since the block below
				// sets it to null, a second call does nothing.
				if (this.m_ConnectionPoint != null)
				{
					// Each sink is unadvised with the cookie it got when it was advised, after
					// which the library stops calling it.
					foreach (_IMiroliaOrderClientEvents_SinkHelper oSinkHelper in this.m_aEventSinkHelpers)
					{
						this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
					}
					// Marshal here is the TordeRex class below, not the runtime's, because only
					// System is imported; it releases the connection point only when that is a COM
					// wrapper.
					Marshal.ReleaseComObject(this.m_ConnectionPoint);
					this.m_ConnectionPoint = null;
					// Both fields are cleared only after every sink was unadvised and the point
					// released; an exception before this line is swallowed by the empty catch and
					// leaves them as they were.
					this.m_aEventSinkHelpers = null;
				}
			}
			catch (Exception)
			{
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
	}

	/// <summary>
	/// Releases a runtime-callable wrapper of a COM object. A connection point that the library hands out as
	/// a managed object holds no COM reference, so there is nothing to release.
	/// </summary>
	internal static class Marshal
	{
		/// <summary>
		/// Marshal.IsComObject is true only for a runtime-callable wrapper; for one, the runtime's
		/// ReleaseComObject lowers its reference count and returns the new count, while any other
		/// object, on which that method would throw ArgumentException, gives 0 with no call; so a
		/// wrapper held once and a managed object both return 0.
		/// </summary>
		public static int ReleaseComObject(object o)
		{
			return System.Runtime.InteropServices.Marshal.IsComObject(o) ? System.Runtime.InteropServices.Marshal.ReleaseComObject(o) : 0;
		}
	}
}
