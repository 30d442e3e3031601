/*
 * Wraps a WCF duplex client for the ISWLiveEliteBroker contract: calls made through Server go to
 * the remote broker, while its callbacks are dispatched to the object held by the supplied
 * InstanceContext.
 */
namespace EvveRen
{
    using SWLiveBase;
    using System.ServiceModel;
    using System.ServiceModel.Channels;

    internal class CSWLiveEliteBrokerChannel : DuplexClientBase<ISWLiveEliteBroker>
    {
        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance) : base(callbackInstance)
        {
        }

        /// <summary>
        /// The named endpoint's binding and address come from the application's configuration file.
        /// </summary>
        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance, string endpointConfigurationName) : base(callbackInstance, endpointConfigurationName)
        {
        }

        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance, string endpointConfigurationName, string address) : base(callbackInstance, endpointConfigurationName, address)
        {
        }

        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance, string endpointConfigurationName, EndpointAddress remoteAddress) : base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }

        /// <summary>
        /// Binding and address are given in code here, so no configuration entry is needed.
        /// </summary>
        internal CSWLiveEliteBrokerChannel(InstanceContext callbackInstance, Binding binding, EndpointAddress remoteAddress) : base(callbackInstance, binding, remoteAddress)
        {
        }

        internal ISWLiveEliteBroker Server
        {
            get
            {
                // The base class creates this proxy lazily and reuses it on later gets.
                return this.Channel;
            }
        }

    }
}
