/*
 * Wraps a WCF duplex client for the ICyveVoPublisherServer contract, so the service can call back
 * into the object held by the supplied InstanceContext. Each constructor passes its arguments
 * unchanged to DuplexClientBase, and the Server property exposes the typed channel for outgoing
 * calls.
 */
namespace CyveVo
{
    using System.ServiceModel;

    
    
    internal class OmniVestPublisherServerChannel : System.ServiceModel.DuplexClientBase<ICyveVoPublisherServer>
    {        
        internal OmniVestPublisherServerChannel(System.ServiceModel.InstanceContext callbackInstance) : 
                base(callbackInstance)
        {
        }

        /// <summary>
        /// The name selects a client endpoint from the application's configuration.
        /// </summary>
        internal OmniVestPublisherServerChannel(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName) : 
                base(callbackInstance, endpointConfigurationName)
        {
        }
        
        /// <summary>
        /// The address string replaces the address of the configured endpoint.
        /// </summary>
        internal OmniVestPublisherServerChannel(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName, string address) : 
                base(callbackInstance, endpointConfigurationName, address)
        {
        }
        
        internal OmniVestPublisherServerChannel(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }
        
        /// <summary>
        /// The binding and address are given directly, so no configuration entry is needed.
        /// </summary>
        internal OmniVestPublisherServerChannel(System.ServiceModel.InstanceContext callbackInstance, System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(callbackInstance, binding, remoteAddress)
        {
        }
        
        internal ICyveVoPublisherServer Server
        {
            // Returns the channel that the base class manages.
            get
            {
                return base.Channel;
            }
        }
    }
}
