/*
 * Starts an SWLive Elite broker host on a free port and goes through the library's internal
 * channel type to check two things: calls reach the server, and status callbacks come back only
 * for the subscribed account.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using System.Threading;
using SWLiveBase;
using SWLiveServer;
using Xunit;

namespace EvveRen.Tests
{
	public class SWLiveEliteBrokerChannelTests
	{
		private class Callback : ISWLiveEliteBrokerCallback
		{
			/// <summary>
			/// Holds each status callback as one string of order id, account, symbol and status; it
			/// is locked while written and pulsed so that WaitFor wakes.
			/// </summary>
			public readonly List<string> Seen = new List<string>();

			public void OrderStatusChanged(long lOrderID, string sAccount, string sSymbol, string sStatus)
			{
				lock (Seen)
				{
					Seen.Add(lOrderID + " " + sAccount + " " + sSymbol + " " + sStatus);
					Monitor.PulseAll(Seen);
				}
			}

			/// <summary>
			/// Waits up to 10 s, waking on each callback or every 100 ms, and returns whether at
			/// least nCount callbacks have arrived.
			/// </summary>
			public bool WaitFor(int nCount)
			{
				lock (Seen)
				{
					DateTime dEnd = DateTime.Now.AddSeconds(10);
					while (Seen.Count < nCount && DateTime.Now < dEnd) Monitor.Wait(Seen, 100);
					return Seen.Count >= nCount;
				}
			}
		}

		private static int FreePort()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			int nPort = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();
			return nPort;
		}

		[Fact]
		public void ChannelCallsTheServerAndGetsItsCallbacks()
		{
			using (SWLiveEliteBrokerHost host = new SWLiveEliteBrokerHost())
			{
				host.Start(FreePort());
				Callback oCallback = new Callback();
				// The channel as the library makes it (internal): the callback object in its InstanceContext.
				Type tChannel = System.Reflection.Assembly.Load("EvveRen").GetType("EvveRen.CSWLiveEliteBrokerChannel", true);
				// The channel's constructor is non-public, so Activator gets instance and
				// non-public binding flags.
				ICommunicationObject oChannel = (ICommunicationObject)Activator.CreateInstance(tChannel,
					System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic, null,
					new object[] { new InstanceContext(oCallback), SWLiveEliteBrokerHost.Binding(), new EndpointAddress(host.Address) }, null);
				try
				{
					ISWLiveEliteBroker oServer = (ISWLiveEliteBroker)tChannel.GetProperty("Server", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(oChannel);
					Assert.True(oServer.Subscribe("Elite1"));
					long lOrder = oServer.PlaceOrder("Elite1", "IBM", 100);
					// An order for an account that was never subscribed; its status must not reach
					// this callback.
					oServer.PlaceOrder("Other", "MSFT", 10);
					Assert.True(oServer.CancelOrder(lOrder));
					// A second cancel of the same order fails.
					Assert.False(oServer.CancelOrder(lOrder));
					Assert.True(oCallback.WaitFor(2));
					// Exactly these two entries, in this order, so no MSFT status and no second
					// cancel was reported.
					Assert.Equal(new[] { lOrder + " Elite1 IBM Working", lOrder + " Elite1 IBM Cancelled" }, oCallback.Seen);
				}
				finally
				{
					// Closing a duplex net.tcp channel waits 60 s under Mono.
					oChannel.Abort();
				}
			}
		}
	}
}
