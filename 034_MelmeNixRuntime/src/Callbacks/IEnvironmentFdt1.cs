namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// An environment specific implementation may be provided by the client to get more information.
    /// In case no clientside environment is provided, runtimeframe provides default implementations for this. 
    /// </summary>
    public interface IEnvironmentFdt1
    {
        /// <summary>
        /// Communication channels offered to DTMs by the environment.
        /// </summary>
        IEnvironmentCommChannelsFdt1 EnvironmentCommChannelsFdt1
        {
            get;
        }

        /// <summary>
        /// Source of custom bus addresses for older-generation DTMs.
        /// </summary>
        ICustomBusAddressProviderFdt1 CustomBusAddressProviderFdt1
        {
            get;
        }

        /// <summary>
        /// Interceptor for DTM callbacks and state changes.
        /// </summary>
        IDTMCallbackInterceptor CallbackInterceptor
        {
            get;
        }
    }
}
