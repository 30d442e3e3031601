// Part of the stand-in servers (see UserDirectory.cs). Mono's net.tcp channels of one listener share
// one binary encoder and hand it their own dictionary session for each message they write, so two
// sessions sending at once can write a message with the other's dictionary, which its client can't
// read. This binding element, put over the transport, makes the server's channels send one message
// at a time.
using System;
using System.Collections;
using System.Reflection;
using System.ServiceModel;
using System.ServiceModel.Channels;

namespace StrategyRunnerServer
{
    public class OneSendAtATimeBindingElement : BindingElement
    {
        private static readonly object SendLock = new object();

        public override BindingElement Clone() { return new OneSendAtATimeBindingElement(); }

        public override T GetProperty<T>(BindingContext context) { return context.GetInnerProperty<T>(); }

        public override bool CanBuildChannelListener<TChannel>(BindingContext context)
        {
            return typeof(TChannel) == typeof(IDuplexSessionChannel) && context.CanBuildInnerChannelListener<TChannel>();
        }

        public override IChannelListener<TChannel> BuildChannelListener<TChannel>(BindingContext context)
        {
            return (IChannelListener<TChannel>)new Listener(context.BuildInnerChannelListener<IDuplexSessionChannel>());
        }

        private class Listener : ChannelListenerBase<IDuplexSessionChannel>
        {
            private readonly IChannelListener<IDuplexSessionChannel> moInner;
            /// <summary>
            /// Mono's TCP listener's own list of the channels it accepted. It checks each new client
            /// against every channel in it and drops the client unserved when one of those has lost
            /// its socket meanwhile; the channels are the wrappers' to close, so it is emptied at
            /// each accept.
            /// </summary>
            private readonly IList moAccepted;

            public Listener(IChannelListener<IDuplexSessionChannel> inner)
            {
                moInner = inner;
                FieldInfo accepted = inner.GetType().GetField("accepted_channels", BindingFlags.NonPublic | BindingFlags.Instance);
                if (accepted != null) moAccepted = accepted.GetValue(inner) as IList;
            }

            public override Uri Uri { get { return moInner.Uri; } }
            public override T GetProperty<T>() { return moInner.GetProperty<T>(); }

            private IDuplexSessionChannel Wrap(IDuplexSessionChannel channel)
            {
                if (moAccepted != null) moAccepted.Clear();
                return channel == null ? null : new Channel(this, channel);
            }

            protected override IDuplexSessionChannel OnAcceptChannel(TimeSpan timeout) { return Wrap(moInner.AcceptChannel(timeout)); }
            protected override IAsyncResult OnBeginAcceptChannel(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginAcceptChannel(timeout, callback, state); }
            protected override IDuplexSessionChannel OnEndAcceptChannel(IAsyncResult result) { return Wrap(moInner.EndAcceptChannel(result)); }
            protected override bool OnWaitForChannel(TimeSpan timeout) { return moInner.WaitForChannel(timeout); }
            protected override IAsyncResult OnBeginWaitForChannel(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginWaitForChannel(timeout, callback, state); }
            protected override bool OnEndWaitForChannel(IAsyncResult result) { return moInner.EndWaitForChannel(result); }
            protected override void OnOpen(TimeSpan timeout) { moInner.Open(timeout); }
            protected override IAsyncResult OnBeginOpen(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginOpen(timeout, callback, state); }
            protected override void OnEndOpen(IAsyncResult result) { moInner.EndOpen(result); }
            protected override void OnClose(TimeSpan timeout) { moInner.Close(timeout); }
            protected override IAsyncResult OnBeginClose(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginClose(timeout, callback, state); }
            protected override void OnEndClose(IAsyncResult result) { moInner.EndClose(result); }

            /// <summary>
            /// Closes the TCP listener rather than aborting it: an aborted one is still open while
            /// its socket stops, and its pending accept then starts another on the stopped socket,
            /// which throws on a pool thread and ends the process. It refuses when its socket is
            /// stopped already, as when the dispatcher's loop closes it at the same time.
            /// </summary>
            protected override void OnAbort()
            {
                try { moInner.Close(TimeSpan.Zero); } catch (InvalidOperationException) { }
            }
        }

        private class Channel : ChannelBase, IDuplexSessionChannel
        {
            private readonly IDuplexSessionChannel moInner;
            private readonly Action<Message, TimeSpan> moSend;

            public Channel(ChannelManagerBase manager, IDuplexSessionChannel inner) : base(manager)
            {
                moInner = inner;
                moSend = Send;
            }

            public IDuplexSession Session { get { return moInner.Session; } }
            public EndpointAddress LocalAddress { get { return moInner.LocalAddress; } }
            public EndpointAddress RemoteAddress { get { return moInner.RemoteAddress; } }
            public Uri Via { get { return moInner.Via; } }
            public override T GetProperty<T>() { return moInner.GetProperty<T>(); }

            public void Send(Message message) { Send(message, DefaultSendTimeout); }
            public void Send(Message message, TimeSpan timeout) { lock (SendLock) moInner.Send(message, timeout); }
            public IAsyncResult BeginSend(Message message, AsyncCallback callback, object state) { return BeginSend(message, DefaultSendTimeout, callback, state); }
            public IAsyncResult BeginSend(Message message, TimeSpan timeout, AsyncCallback callback, object state) { return moSend.BeginInvoke(message, timeout, callback, state); }
            public void EndSend(IAsyncResult result) { moSend.EndInvoke(result); }

            public Message Receive() { return moInner.Receive(); }
            public Message Receive(TimeSpan timeout) { return moInner.Receive(timeout); }
            public IAsyncResult BeginReceive(AsyncCallback callback, object state) { return moInner.BeginReceive(callback, state); }
            public IAsyncResult BeginReceive(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginReceive(timeout, callback, state); }
            public Message EndReceive(IAsyncResult result) { return moInner.EndReceive(result); }
            public bool TryReceive(TimeSpan timeout, out Message message) { return moInner.TryReceive(timeout, out message); }
            public IAsyncResult BeginTryReceive(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginTryReceive(timeout, callback, state); }
            public bool EndTryReceive(IAsyncResult result, out Message message) { return moInner.EndTryReceive(result, out message); }
            public bool WaitForMessage(TimeSpan timeout) { return moInner.WaitForMessage(timeout); }
            public IAsyncResult BeginWaitForMessage(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginWaitForMessage(timeout, callback, state); }
            public bool EndWaitForMessage(IAsyncResult result) { return moInner.EndWaitForMessage(result); }

            protected override void OnOpen(TimeSpan timeout) { moInner.Open(timeout); }
            protected override IAsyncResult OnBeginOpen(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginOpen(timeout, callback, state); }
            protected override void OnEndOpen(IAsyncResult result) { moInner.EndOpen(result); }
            protected override void OnClose(TimeSpan timeout) { moInner.Close(timeout); }
            protected override IAsyncResult OnBeginClose(TimeSpan timeout, AsyncCallback callback, object state) { return moInner.BeginClose(timeout, callback, state); }
            protected override void OnEndClose(IAsyncResult result) { moInner.EndClose(result); }
            protected override void OnAbort() { moInner.Abort(); }
        }
    }
}
