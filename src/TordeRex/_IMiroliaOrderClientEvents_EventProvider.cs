/*
 * Connects .NET delegates to a COM object's outgoing event interface. The constructor keeps the
 * source object as a connection point container, and the first handler added looks up one
 * connection point on it. Each add_ method wraps its handler in a new sink helper, advises the
 * connection point with it, and stores the returned cookie and the delegate in that helper, which
 * goes into a shared list. Each remove_ method finds the first helper whose matching delegate
 * equals the handler, unadvises its cookie and drops it. When that helper was the only one listed,
 * the connection point is released and both fields reset to null, so the next add starts over. All
 * of this runs under a monitor lock on the provider instance.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace TordeRex
{
	internal sealed partial class _IMiroliaOrderClientEvents_EventProvider : TordeRex._IMiroliaOrderClientEvents_Event, IDisposable
	{
		/// <summary>
		/// The source object given to the constructor, cast once. Init asks it for the connection
		/// point whenever m_ConnectionPoint has been reset to null.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Holds one sink helper per successful add call, for every event kind, in call order. It
		/// is null before the first add and again after the last helper is removed; the remove_
		/// methods treat null as nothing to remove.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// The connection point that every listed helper is advised on. The add_ methods take a
		/// null value here as the signal to run Init, which also starts a fresh helper list.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Looks up the connection point for one outgoing interface and starts an empty helper
		/// list. Callers hold the lock and call it only when m_ConnectionPoint is null. After a
		/// release both fields are null together, so no populated list is replaced here.
		/// </summary>
		private void Init()
		{
			// FindConnectionPoint fills this. If that call throws, neither field is assigned and
			// m_ConnectionPoint stays null.
			IConnectionPoint pConnectionPoint = null;
			// The interface identifier of the outgoing event interface, built from a fixed 16-byte
			// array. FindConnectionPoint takes it by ref, so it lives in a local.
			Guid gUID = new Guid(new byte[]
			{
				110,
				136,
				163,
				8,
				143,
				121,
				157,
				79,
				145,
				48,
				135,
				19,
				38,
				89,
				15,
				231
				});
			// A failing HRESULT from the container surfaces as an exception that propagates to the
			// add_ caller, before any helper is created or advised.
			this.m_ConnectionPointContainer.FindConnectionPoint(ref gUID, out pConnectionPoint);
			// Assigned before the list is created. The add_ methods test this field, not the list,
			// to decide whether Init is needed.
			this.m_ConnectionPoint = pConnectionPoint;
			// A fresh list per Init, so helpers from a released connection point never share a
			// list with helpers advised on a newly found one.
			this.m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Subscribes a handler. Under the lock it makes sure a connection point exists, advises a
		/// new helper, then records it. Each call makes its own helper and its own registration, so
		/// adding the same delegate twice yields two helpers and two cookies. Example: the first
		/// add of any kind runs Init and leaves the list at count 1; a second add skips Init and
		/// reaches count 2.
		/// </summary>
		public void add_OnConnect(TordeRex._IMiroliaOrderClientEvents_OnConnectEventHandler value)
		{
			// Monitor.Enter sets this only once the lock is actually held, so the finally block
			// exits the monitor only if it was entered.
			bool lockTaken = false;
			try
			{
				// Locks on the provider object itself. Any other code that locks on this instance
				// contends for the same monitor.
				System.Threading.Monitor.Enter(this, ref lockTaken);
				// This is null before the first add and after a remove released the connection
				// point; in both cases Init rebuilds both fields.
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				// The sink object handed to the COM source. Here it receives the cookie and a
				// single delegate field, and its other delegate fields are left unset.
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				// Registers the helper as a sink with the COM source, which returns a cookie
				// naming this registration. If Advise throws, the helper is never stored and
				// finally still releases the lock.
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				// Kept on the helper because the remove_ path must pass this exact cookie to
				// Unadvise.
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Only the OnConnect field is set, so remove_OnConnect is the only remove method
				// that can match this helper.
				iMiroliaOrderClientEvents_SinkHelper.m_OnConnectDelegate = value;
				// Listed only after Advise succeeded, so each listed helper has a registration
				// waiting to be ended.
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Unsubscribes the first helper whose OnConnect delegate equals the handler, using
		/// delegate equality (same target and method list). Example: with two helpers listed, count
		/// is 2, one is removed and the connection point stays; removing the other sees count 1 and
		/// releases it. A handler never added changes nothing.
		/// </summary>
		public void remove_OnConnect(TordeRex._IMiroliaOrderClientEvents_OnConnectEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				// Null means no add has happened since the last release, so there is nothing to
				// search and the connection point is not touched.
				if (this.m_aEventSinkHelpers != null)
				{
					// Count is read once before the loop. The loop exits with break right after
					// the only RemoveAt, so no index shifted by the removal is ever read.
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						// Helpers made by other add_ methods have a null OnConnect field and are
						// skipped. A helper whose stored delegate is null is never matched here.
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnConnectDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnConnectDelegate.Equals(value))
						{
							// The helper leaves the list before Unadvise runs. If Unadvise throws,
							// the helper is already out of the list.
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							// Count was taken before RemoveAt, so 1 means the list is now empty of
							// helpers of any kind.
							if (count == 1)
							{
								// Drops this wrapper's reference to the connection point. Both
								// fields are then nulled so the next add_ call runs Init again.
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							// Only one helper goes per call, so a delegate added twice needs two
							// remove calls.
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Follows the same path as add_OnConnect, but the handler goes into the helper's OnClose
		/// field. Helpers of every kind share one list and one connection point, so the first
		/// OnClose subscription runs Init only if nothing else is subscribed.
		/// </summary>
		public void add_OnClose(TordeRex._IMiroliaOrderClientEvents_OnCloseEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Setting only this field ties the helper to remove_OnClose and to no other remove
				// method.
				iMiroliaOrderClientEvents_SinkHelper.m_OnCloseDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Example of shared state: with one OnConnect helper and one OnClose helper listed,
		/// removing the OnClose handler sees count 2 and keeps the connection point for the
		/// OnConnect registration.
		/// </summary>
		public void remove_OnClose(TordeRex._IMiroliaOrderClientEvents_OnCloseEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnCloseDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnCloseDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// Ends the COM registration that add_OnClose made, identified by the
							// cookie stored at that time.
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Advise runs even when the same handler is already listed; each call adds its own COM
		/// registration and helper.
		/// </summary>
		public void add_OnLogonSucceed(TordeRex._IMiroliaOrderClientEvents_OnLogonSucceedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				// The COM source chooses the cookie. This code only stores it and later hands it
				// back to Unadvise.
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				iMiroliaOrderClientEvents_SinkHelper.m_OnLogonSucceedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Example with duplicates: after two adds of handler h, helpers A and B both hold h. One
		/// remove finds A at index 0, unadvises A's cookie and stops, leaving B registered and the
		/// list at count 1.
		/// </summary>
		public void remove_OnLogonSucceed(TordeRex._IMiroliaOrderClientEvents_OnLogonSucceedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						// Delegate equality compares target and method list, so a separately
						// created delegate for the same method and instance still matches.
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnLogonSucceedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnLogonSucceedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The lock is held across the null check, Init and Advise, so a concurrent remove_ cannot
		/// release the connection point between those steps.
		/// </summary>
		public void add_OnSubmit(TordeRex._IMiroliaOrderClientEvents_OnSubmitEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Only the OnSubmit slot is filled, which is how remove_OnSubmit later recognises
				// this helper among helpers of other kinds.
				iMiroliaOrderClientEvents_SinkHelper.m_OnSubmitDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Called before any add, it finds the list null and returns without touching the
		/// connection point.
		/// </summary>
		public void remove_OnSubmit(TordeRex._IMiroliaOrderClientEvents_OnSubmitEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					// Example: count 3 with the match at index 1 runs RemoveAt(1) and Unadvise.
					// Count is not 1, so the connection point is kept, then the loop breaks.
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnSubmitDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnSubmitDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// If Init throws, m_ConnectionPoint stays null and no list exists, so the next add_ of any
		/// kind tries Init again.
		/// </summary>
		public void add_OnAcknowledge(TordeRex._IMiroliaOrderClientEvents_OnAcknowledgeEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// The helper is tied to remove_OnAcknowledge by this field alone; the cookie is
				// what the COM side knows it by.
				iMiroliaOrderClientEvents_SinkHelper.m_OnAcknowledgeDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// When no helper holds a matching OnAcknowledge delegate, the loop runs to count and
		/// nothing changes.
		/// </summary>
		public void remove_OnAcknowledge(TordeRex._IMiroliaOrderClientEvents_OnAcknowledgeEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnAcknowledgeDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnAcknowledgeDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// The cookie saved at add time identifies which registration to end;
							// other helpers' registrations are untouched.
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The add_ methods differ only in the handler type and which helper field receives it.
		/// remove_OnExecute matches on the OnExecute field alone, so the pairing must stay aligned.
		/// </summary>
		public void add_OnExecute(TordeRex._IMiroliaOrderClientEvents_OnExecuteEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Assigned after Advise; the lock is still held, so no remove_ call can scan this
				// helper before its fields are filled.
				iMiroliaOrderClientEvents_SinkHelper.m_OnExecuteDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Removes at most one OnExecute subscription per call and releases the connection point
		/// only if nothing of any kind remains.
		/// </summary>
		public void remove_OnExecute(TordeRex._IMiroliaOrderClientEvents_OnExecuteEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnExecuteDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnExecuteDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								// Reached only when this was the last helper of any kind, not
								// merely the last OnExecute handler.
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Accessor pair for the event named OnRemove: add_OnRemove subscribes a handler and
		/// remove_OnRemove unsubscribes it, exactly like the other pairs.
		/// </summary>
		public void add_OnRemove(TordeRex._IMiroliaOrderClientEvents_OnRemoveEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				// The registration is made before the helper is listed, so a failure here leaves
				// the list as it was.
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				iMiroliaOrderClientEvents_SinkHelper.m_OnRemoveDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Matches only helpers whose OnRemove field is set, then unadvises and drops the first
		/// equal one.
		/// </summary>
		public void remove_OnRemove(TordeRex._IMiroliaOrderClientEvents_OnRemoveEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						// Both the null test and Equals must pass, so helpers created for other
						// events are passed over.
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnRemoveDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnRemoveDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The list keeps call order across all events; each later removal shifts the helpers after
		/// it down by one index.
		/// </summary>
		public void add_OnHistoryAdded(TordeRex._IMiroliaOrderClientEvents_OnHistoryAddedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Stored after Advise so the helper is fully filled in before any remove method
				// can see it in the list.
				iMiroliaOrderClientEvents_SinkHelper.m_OnHistoryAddedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Linear search from index 0. With n helpers listed, a removal inspects at most n entries
		/// and stops at the first match.
		/// </summary>
		public void remove_OnHistoryAdded(TordeRex._IMiroliaOrderClientEvents_OnHistoryAddedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnHistoryAddedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnHistoryAddedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// Called after RemoveAt; the list no longer holds this helper whether
							// or not Unadvise succeeds.
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// A fresh helper per call. Example: adding handlers p and q gives two helpers with
		/// separate cookies, and the list count rises by 2.
		/// </summary>
		public void add_OnPositionAdded(TordeRex._IMiroliaOrderClientEvents_OnPositionAddedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				// This is the point where the COM source starts holding a reference to the helper
				// as its sink.
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				iMiroliaOrderClientEvents_SinkHelper.m_OnPositionAddedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Removing p from the example above leaves q's helper and its registration in place, and
		/// the connection point stays alive.
		/// </summary>
		public void remove_OnPositionAdded(TordeRex._IMiroliaOrderClientEvents_OnPositionAddedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnPositionAddedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnPositionAddedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								// The release happens inside the lock, so no add_ can be using the
								// connection point while its wrapper reference is dropped.
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The null check means the first subscriber of any event pays for FindConnectionPoint;
		/// later ones reuse the stored point.
		/// </summary>
		public void add_OnPositionUpdated(TordeRex._IMiroliaOrderClientEvents_OnPositionUpdatedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Tying the handler to this field is what lets remove_OnPositionUpdated find the
				// helper again.
				iMiroliaOrderClientEvents_SinkHelper.m_OnPositionUpdatedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Unsubscribes the first equal OnPositionUpdated handler; helpers listed later keep their
		/// order.
		/// </summary>
		public void remove_OnPositionUpdated(TordeRex._IMiroliaOrderClientEvents_OnPositionUpdatedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnPositionUpdatedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnPositionUpdatedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// The registration ends before the possible release of the connection
							// point, so Unadvise is always called on a live connection point.
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Each call adds one helper, whichever event it serves, so the count that triggers release
		/// counts subscriptions of all kinds.
		/// </summary>
		public void add_OnBalanceUpdate(TordeRex._IMiroliaOrderClientEvents_OnBalanceUpdateEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				// If this throws after Init ran, the connection point and an empty list remain,
				// and the next add_ skips Init.
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				iMiroliaOrderClientEvents_SinkHelper.m_OnBalanceUpdateDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Example: one OnBalanceUpdate helper and nothing else listed gives count 1, so removal
		/// releases the connection point and nulls the list.
		/// </summary>
		public void remove_OnBalanceUpdate(TordeRex._IMiroliaOrderClientEvents_OnBalanceUpdateEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnBalanceUpdateDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnBalanceUpdateDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								// With the list null, later remove_ calls return at once until an
								// add_ runs Init again.
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Locking around the whole body keeps the check, advise and list add as one step relative
		/// to the other accessors.
		/// </summary>
		public void add_OnDefaultAccountChanged(TordeRex._IMiroliaOrderClientEvents_OnDefaultAccountChangedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Only this delegate slot is filled, which keeps remove_OnDefaultAccountChanged
				// from matching helpers of other events.
				iMiroliaOrderClientEvents_SinkHelper.m_OnDefaultAccountChangedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Searches for the first helper whose OnDefaultAccountChanged delegate equals the handler;
		/// a handler not listed leaves all state unchanged.
		/// </summary>
		public void remove_OnDefaultAccountChanged(TordeRex._IMiroliaOrderClientEvents_OnDefaultAccountChangedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnDefaultAccountChangedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnDefaultAccountChangedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// Uses the cookie from the matching helper, not from any other entry,
							// so only that subscription is ended.
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Works the same way as the other add_ methods. The helper list is created by Init, so
		/// this method never sees it null after the check.
		/// </summary>
		public void add_OnAccountLoading(TordeRex._IMiroliaOrderClientEvents_OnAccountLoadingEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				// A cookie of 0 before the call is only an initial value; the out parameter is
				// overwritten by Advise.
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				iMiroliaOrderClientEvents_SinkHelper.m_OnAccountLoadingDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// When nothing is listed, count is 0, the loop body never runs and the call returns.
		/// </summary>
		public void remove_OnAccountLoading(TordeRex._IMiroliaOrderClientEvents_OnAccountLoadingEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnAccountLoadingDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnAccountLoadingDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Subscribes through a new helper; the earlier helpers and their registrations are left as
		/// they are.
		/// </summary>
		public void add_OnAccountLoaded(TordeRex._IMiroliaOrderClientEvents_OnAccountLoadedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// The handler goes into this field only; the helper's other delegate fields stay
				// unset by this method.
				iMiroliaOrderClientEvents_SinkHelper.m_OnAccountLoadedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Unsubscribes one matching OnAccountLoaded handler. Example: count 4 with the match at
		/// index 3 removes it, count is not 1, so the connection point stays.
		/// </summary>
		public void remove_OnAccountLoaded(TordeRex._IMiroliaOrderClientEvents_OnAccountLoadedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnAccountLoadedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnAccountLoadedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								// Nulled together with m_ConnectionPoint, keeping the two fields
								// in step for the null checks in both add_ and remove_ paths.
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The handler is wrapped in its own helper and advised separately, even if another event's
		/// handler is the same delegate object.
		/// </summary>
		public void add_OnCancelPlaced(TordeRex._IMiroliaOrderClientEvents_OnCancelPlacedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Only this slot links the helper to remove_OnCancelPlaced.
				iMiroliaOrderClientEvents_SinkHelper.m_OnCancelPlacedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// A delegate subscribed to OnCancelPlaced and also to another event is matched here only
		/// through the OnCancelPlaced field.
		/// </summary>
		public void remove_OnCancelPlaced(TordeRex._IMiroliaOrderClientEvents_OnCancelPlacedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnCancelPlacedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnCancelPlacedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							// Count is the size before removal; a list of exactly one entry ends
							// up empty and the connection point is released.
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The lock protects both the shared list and the connection point field from concurrent
		/// add_ and remove_ calls.
		/// </summary>
		public void add_OnReplacePlaced(TordeRex._IMiroliaOrderClientEvents_OnReplacePlacedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				// Advise hands the COM source this helper as the sink; the cookie names that
				// registration from then on.
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				iMiroliaOrderClientEvents_SinkHelper.m_OnReplacePlacedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Looks only at OnReplacePlaced slots and ends the first equal subscription, then stops
		/// scanning.
		/// </summary>
		public void remove_OnReplacePlaced(TordeRex._IMiroliaOrderClientEvents_OnReplacePlacedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnReplacePlacedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnReplacePlacedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								// After this the provider holds no connection point, and an add_
								// call must run Init again.
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// A first subscription here runs Init only if no helper of any kind is currently listed.
		/// </summary>
		public void add_OnReplaceRejected(TordeRex._IMiroliaOrderClientEvents_OnReplaceRejectedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Filled after the cookie, still under the lock, so the helper is complete before
				// it is listed.
				iMiroliaOrderClientEvents_SinkHelper.m_OnReplaceRejectedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Removing a handler that was added twice removes one of its two helpers per call, the one
		/// at the lower index first.
		/// </summary>
		public void remove_OnReplaceRejected(TordeRex._IMiroliaOrderClientEvents_OnReplaceRejectedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnReplaceRejectedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnReplaceRejectedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// Ends the registration for the removed helper only; other
							// OnReplaceRejected helpers remain advised.
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Each call costs one Advise on the COM source and one list entry.
		/// </summary>
		public void add_OnCancelRejected(TordeRex._IMiroliaOrderClientEvents_OnCancelRejectedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// This is the field remove_OnCancelRejected compares against; it is not set on
				// helpers for other events.
				iMiroliaOrderClientEvents_SinkHelper.m_OnCancelRejectedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// The list count read here includes helpers of all kinds, not just OnCancelRejected ones.
		/// </summary>
		public void remove_OnCancelRejected(TordeRex._IMiroliaOrderClientEvents_OnCancelRejectedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnCancelRejectedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnCancelRejectedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// Unadvise comes after RemoveAt, so the list never holds a helper
							// whose registration has ended.
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The null check on m_ConnectionPoint covers both the very first add and an add after a
		/// full release.
		/// </summary>
		public void add_OnAccountUnavailable(TordeRex._IMiroliaOrderClientEvents_OnAccountUnavailableEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Binds this handler to the helper's OnAccountUnavailable slot, which
				// remove_OnAccountUnavailable later inspects.
				iMiroliaOrderClientEvents_SinkHelper.m_OnAccountUnavailableDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Example: if three helpers are listed and none holds this handler, all three are checked
		/// and the call returns with nothing changed.
		/// </summary>
		public void remove_OnAccountUnavailable(TordeRex._IMiroliaOrderClientEvents_OnAccountUnavailableEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnAccountUnavailableDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnAccountUnavailableDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								// Reached only from the single-entry case, after which both shared
								// fields are null.
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Adds one registration per call through a new helper, sharing the connection point
		/// already held.
		/// </summary>
		public void add_OnPositionStrategyGroupAdded(TordeRex._IMiroliaOrderClientEvents_OnPositionStrategyGroupAddedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				// The helper passes to the COM source as the sink object; the returned cookie goes
				// onto it next.
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupAddedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Matches by the OnPositionStrategyGroupAdded field alone, so the related group-updated
		/// and group-removed helpers are skipped.
		/// </summary>
		public void remove_OnPositionStrategyGroupAdded(TordeRex._IMiroliaOrderClientEvents_OnPositionStrategyGroupAddedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupAddedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupAddedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								// Clears the field so an add_ made after this release finds it
								// null and looks the connection point up again.
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The lockTaken flag guards the finally block if Monitor.Enter fails, so Exit never runs
		/// without a held lock.
		/// </summary>
		public void add_OnPositionStrategyGroupUpdated(TordeRex._IMiroliaOrderClientEvents_OnPositionStrategyGroupUpdatedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Only this slot is set; remove_OnPositionStrategyGroupUpdated relies on it to
				// find the helper.
				iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupUpdatedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Unsubscribes the first equal handler and stops. Remaining helpers keep their
		/// registrations and relative order.
		/// </summary>
		public void remove_OnPositionStrategyGroupUpdated(TordeRex._IMiroliaOrderClientEvents_OnPositionStrategyGroupUpdatedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupUpdatedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupUpdatedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								// Because this runs while the lock is held, no add_ call can
								// advise on this connection point after its reference is dropped
								// here.
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Same path as the other add_ methods: Init when no connection point is held, then Advise
		/// and list the helper.
		/// </summary>
		public void add_OnPositionStrategyGroupRemoved(TordeRex._IMiroliaOrderClientEvents_OnPositionStrategyGroupRemovedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Ties the helper to remove_OnPositionStrategyGroupRemoved; this is the only
				// delegate slot set on it.
				iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupRemovedDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// With the list null or without a match, the call leaves the connection point and the list
		/// untouched.
		/// </summary>
		public void remove_OnPositionStrategyGroupRemoved(TordeRex._IMiroliaOrderClientEvents_OnPositionStrategyGroupRemovedEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupRemovedDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnPositionStrategyGroupRemovedDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// Uses the cookie stored by add_OnPositionStrategyGroupRemoved for
							// this helper.
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// A new helper per call. Example: two subscribers of this event plus one of any other
		/// event leave three helpers in the list.
		/// </summary>
		public void add_OnJournalSubmit(TordeRex._IMiroliaOrderClientEvents_OnJournalSubmitEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// The handler goes into this slot only, which is what remove_OnJournalSubmit
				// compares.
				iMiroliaOrderClientEvents_SinkHelper.m_OnJournalSubmitDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// In the example above, removing one OnJournalSubmit handler sees count 3, so the
		/// connection point stays.
		/// </summary>
		public void remove_OnJournalSubmit(TordeRex._IMiroliaOrderClientEvents_OnJournalSubmitEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnJournalSubmitDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnJournalSubmitDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								// Only when the removed helper was the only entry does the
								// provider give up its connection point reference.
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Subscribes through the shared connection point, first creating it through Init when none
		/// is held.
		/// </summary>
		public void add_OnBeforeAccountsReload(TordeRex._IMiroliaOrderClientEvents_OnBeforeAccountsReloadEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = new TordeRex._IMiroliaOrderClientEvents_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(iMiroliaOrderClientEvents_SinkHelper, out dwCookie);
				iMiroliaOrderClientEvents_SinkHelper.m_dwCookie = dwCookie;
				// Only this slot receives the handler, linking the helper to
				// remove_OnBeforeAccountsReload.
				iMiroliaOrderClientEvents_SinkHelper.m_OnBeforeAccountsReloadDelegate = value;
				this.m_aEventSinkHelpers.Add(iMiroliaOrderClientEvents_SinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		/// <summary>
		/// Finds the first helper with an equal OnBeforeAccountsReload delegate, ends its
		/// registration and drops it.
		/// </summary>
		public void remove_OnBeforeAccountsReload(TordeRex._IMiroliaOrderClientEvents_OnBeforeAccountsReloadEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						TordeRex._IMiroliaOrderClientEvents_SinkHelper iMiroliaOrderClientEvents_SinkHelper = (TordeRex._IMiroliaOrderClientEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (iMiroliaOrderClientEvents_SinkHelper.m_OnBeforeAccountsReloadDelegate != null && iMiroliaOrderClientEvents_SinkHelper.m_OnBeforeAccountsReloadDelegate.Equals(value))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(iMiroliaOrderClientEvents_SinkHelper.m_dwCookie);
							if (count == 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								// After release both fields are null; the provider can be
								// subscribed to again later, and Init then builds a new list.
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Takes the event source object. No connection point is looked up until the first add_
		/// call. The cast throws InvalidCastException when the object does not implement
		/// IConnectionPointContainer.
		/// </summary>
		public _IMiroliaOrderClientEvents_EventProvider(object pContainer)
		{
			this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pContainer;
		}

		// Implement IDisposable.
		public void Dispose()
		{
			// Runs the finalization logic right away instead of waiting for the garbage collector.
			this.Finalize();
			// Tells the runtime not to call the finalizer later, since its work has just been
			// done.
			GC.SuppressFinalize(this);
		}
	}
}
