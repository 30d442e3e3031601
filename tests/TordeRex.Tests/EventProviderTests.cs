/*
 * Tests the event provider that the runtime builds for the order client's event interface, reached
 * by constructing the provider type named in the interface's attribute around a client. Handlers
 * are added and removed through the provider, the client raises events by name, and SinkCount
 * shows how many sinks remain advised.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
using MiroliaOrderClient;
using Xunit;

namespace TordeRex.Tests
{
	public class EventProviderTests
	{
		// The provider that the runtime creates for the order client's event interface (its ComEventInterface).
		private static _IMiroliaOrderClientEvents_Event Events(OrderClient oClient)
		{
			Type tProvider = typeof(_IMiroliaOrderClientEvents_Event).GetCustomAttribute<ComEventInterfaceAttribute>().EventProvider;
			return (_IMiroliaOrderClientEvents_Event)Activator.CreateInstance(tProvider, oClient);
		}

		[Fact]
		public void HandlerAddedThroughTheProviderGetsTheEventUntilRemoved()
		{
			var oClient = new OrderClient();
			var oEvents = Events(oClient);
			var asSeen = new List<string>();
			_IMiroliaOrderClientEvents_OnCancelRejectedEventHandler oRejected = (order, reason) => asSeen.Add(order + ":" + reason);
			_IMiroliaOrderClientEvents_OnConnectEventHandler oConnect = () => asSeen.Add("connect");

			oEvents.OnCancelRejected += oRejected;
			oEvents.OnConnect += oConnect;
			oClient.RaiseEvent("OnCancelRejected", "ORD1", "too late");
			oClient.RaiseEvent("OnConnect");
			Assert.Equal(new[] { "ORD1:too late", "connect" }, asSeen);

			oEvents.OnCancelRejected -= oRejected;
			oEvents.OnConnect -= oConnect;
			// With both handlers removed no sink remains, so the following raise leaves the count
			// at two.
			Assert.Equal(0, oClient.SinkCount);
			oClient.RaiseEvent("OnConnect");
			Assert.Equal(2, asSeen.Count);

			// After the connection point was released, the next add looks it up again.
			oEvents.OnConnect += oConnect;
			oClient.RaiseEvent("OnConnect");
			Assert.Equal(3, asSeen.Count);
		}

		[Fact]
		public void SameHandlerTwiceTakesTwoRemovesAndDisposeUnadvisesAll()
		{
			var oClient = new OrderClient();
			var oEvents = Events(oClient);
			int nCalls = 0;
			_IMiroliaOrderClientEvents_OnExecuteEventHandler oExecute = order => nCalls++;

			// The same delegate added twice is called twice per raise, giving 2; one removal
			// leaves one copy, so the next raise makes 3.
			oEvents.OnExecute += oExecute;
			oEvents.OnExecute += oExecute;
			oClient.RaiseEvent("OnExecute", "ORD1");
			Assert.Equal(2, nCalls);
			oEvents.OnExecute -= oExecute;
			oClient.RaiseEvent("OnExecute", "ORD1");
			Assert.Equal(3, nCalls);

			oEvents.OnPositionAdded += position => nCalls += 10;
			((IDisposable)oEvents).Dispose();
			// Dispose must unadvise both the remaining OnExecute copy and the OnPositionAdded
			// handler.
			Assert.Equal(0, oClient.SinkCount);
		}
	}
}
