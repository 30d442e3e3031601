/*
 * Wraps the duplex client base for IStrategyRunnerServer, so that calls to the server and the
 * server's callbacks share one required session. Each constructor passes the callback
 * InstanceContext, plus an endpoint configuration name, an address or a binding, straight to the
 * base class. Server exposes the typed channel through which every operation is invoked.
 */
namespace StrategyRunner
{
    
    
    internal class StrategyRunnerServerChannel : System.ServiceModel.DuplexClientBase<IStrategyRunnerServer>
    {
        
        internal StrategyRunnerServerChannel(System.ServiceModel.InstanceContext callbackInstance) : 
                base(callbackInstance)
        {
        }
        
        internal StrategyRunnerServerChannel(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName) : 
                base(callbackInstance, endpointConfigurationName)
        {
        }
        
        internal StrategyRunnerServerChannel(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName, string address) : 
                base(callbackInstance, endpointConfigurationName, address)
        {
        }
        
        internal StrategyRunnerServerChannel(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(callbackInstance, endpointConfigurationName, remoteAddress)
        {
        }
        
        internal StrategyRunnerServerChannel(System.ServiceModel.InstanceContext callbackInstance, System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(callbackInstance, binding, remoteAddress)
        {
        }
        
        /// <summary>
        /// Callbacks from the server are dispatched to the object wrapped by the InstanceContext
        /// given at construction, so that object must implement IStrategyRunnerServerCallback.
        /// </summary>
        internal IStrategyRunnerServer Server
        {
            get
            {
                return this.Channel;
            }
        }
    }
}
