/*
 * Wraps a WCF duplex client for the ICyveVoServer contract. Each constructor hands
 * DuplexClientBase the callback InstanceContext, which receives calls coming back from the server,
 * plus an endpoint configuration name, address or binding. Server exposes the typed channel for
 * outgoing calls.
 */
using System.ServiceModel;

namespace CyveVo
{
    internal class OmniVestServerChannel : DuplexClientBase<ICyveVoServer>
    {
        internal OmniVestServerChannel(InstanceContext callbackInstance)
            : base(callbackInstance)
        {
        }

        internal OmniVestServerChannel(InstanceContext callbackInstance, string endpointConfigurationName)
            : base(callbackInstance, endpointConfigurationName)
        {
        }

        internal OmniVestServerChannel(InstanceContext callbackInstance, string endpointConfigurationName,
            string address, System.TimeSpan timeout)
            : base(callbackInstance, endpointConfigurationName, address)
        {
            // The one timeout is copied to the open, receive and send timeouts, so connecting,
            // waiting for incoming messages and each outgoing call share the same limit,
            // overriding the configured values.
            this.Endpoint.Binding.OpenTimeout = timeout;
            this.Endpoint.Binding.ReceiveTimeout = timeout;
            this.Endpoint.Binding.SendTimeout = timeout;
        }

        internal OmniVestServerChannel(InstanceContext callbackInstance, string endpointConfigurationName,
            System.ServiceModel.EndpointAddress remoteAddress) :
            base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }

        internal OmniVestServerChannel(InstanceContext callbackInstance, System.ServiceModel.Channels.Binding binding,
            System.ServiceModel.EndpointAddress remoteAddress) :
            base(callbackInstance, binding, remoteAddress)
        {
        }

        internal ICyveVoServer Server
        {
            // Calls on this channel go to the remote service, and replies pushed back from it
            // arrive on the callback instance passed at construction.
            get { return Channel; }
        }
    }
}
