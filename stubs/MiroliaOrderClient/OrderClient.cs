// Stand-in for the Mirolia order-client library (COM, Windows only): the order client as a connection-point
// container. Its one connection point serves the library's outgoing event interface; a sink is advised only
// if it implements that interface, and each event the client raises is called on every advised sink through
// that interface, as the library's dispatch call would be.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace MiroliaOrderClient
{
	public class OrderClient : IConnectionPointContainer
	{
		/// <summary>The outgoing event interface of the order client.</summary>
		public static readonly Guid EventsInterfaceId = new Guid("08A3886E-798F-4F9D-9130-871326590FE7");

		private const int CONNECT_E_NOCONNECTION = unchecked((int)0x80040200);
		private const int CONNECT_E_CANNOTCONNECT = unchecked((int)0x80040202);
		private const int E_NOTIMPL = unchecked((int)0x80004001);

		private readonly EventConnectionPoint moEvents;

		public OrderClient()
		{
			moEvents = new EventConnectionPoint(this, EventsInterfaceId);
		}

		/// <summary>Number of sinks advised on the events' connection point.</summary>
		public int SinkCount
		{
			get { return moEvents.SinkCount; }
		}

		/// <summary>Calls the named event with its arguments on every advised sink.</summary>
		public void RaiseEvent(string sEvent, params object[] args)
		{
			moEvents.Fire(sEvent, args);
		}

		public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
		{
			if (riid != EventsInterfaceId)
			{
				throw new COMException("No connection point for " + riid.ToString("B"), CONNECT_E_NOCONNECTION);
			}
			ppCP = moEvents;
		}

		public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
		{
			throw new COMException("EnumConnectionPoints", E_NOTIMPL);
		}

		private sealed class EventConnectionPoint : IConnectionPoint
		{
			private readonly IConnectionPointContainer moContainer;
			private readonly Guid mgInterface;
			private readonly Dictionary<int, object> moSinks = new Dictionary<int, object>();
			private int mnNextCookie = 1;

			public EventConnectionPoint(IConnectionPointContainer oContainer, Guid gInterface)
			{
				moContainer = oContainer;
				mgInterface = gInterface;
			}

			public int SinkCount
			{
				get { lock (moSinks) { return moSinks.Count; } }
			}

			public void GetConnectionInterface(out Guid pIID)
			{
				pIID = mgInterface;
			}

			public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
			{
				ppCPC = moContainer;
			}

			public void Advise(object pUnkSink, out int pdwCookie)
			{
				if (pUnkSink == null || EventsInterface(pUnkSink) == null)
				{
					throw new COMException("The sink does not implement the event interface", CONNECT_E_CANNOTCONNECT);
				}
				lock (moSinks)
				{
					pdwCookie = mnNextCookie++;
					moSinks.Add(pdwCookie, pUnkSink);
				}
			}

			public void Unadvise(int dwCookie)
			{
				lock (moSinks)
				{
					if (!moSinks.Remove(dwCookie))
					{
						throw new COMException("No connection for cookie " + dwCookie, CONNECT_E_NOCONNECTION);
					}
				}
			}

			public void EnumConnections(out IEnumConnections ppEnum)
			{
				throw new COMException("EnumConnections", E_NOTIMPL);
			}

			public void Fire(string sEvent, object[] args)
			{
				object[] aoSinks;
				lock (moSinks)
				{
					aoSinks = moSinks.OrderBy(kv => kv.Key).Select(kv => kv.Value).ToArray();
				}
				foreach (object oSink in aoSinks)
				{
					MethodInfo oMethod = EventsInterface(oSink).GetMethod(sEvent);
					if (oMethod == null)
					{
						throw new ArgumentException("The event interface has no event " + sEvent, nameof(sEvent));
					}
					try
					{
						oMethod.Invoke(oSink, args);
					}
					catch (TargetInvocationException ex)
					{
						throw ex.InnerException;
					}
				}
			}

			private Type EventsInterface(object oSink)
			{
				return oSink.GetType().GetInterfaces().FirstOrDefault(t => t.GUID == mgInterface);
			}
		}
	}
}
