namespace AppDomainExtension.LifetimeWrapper
{
    /// <summary>
    /// Base class for LifetimeWrappers
    /// </summary>
    /// <typeparam name="TProxy">The type of the Proxy</typeparam>
    internal class LifetimeWrapperBase<TProxy> where TProxy : Proxy.ProxyBase
    {
        /// <summary>
        /// Proxy
        /// </summary>
        internal TProxy Proxy { get; private set; }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="proxy">Proxy</param>
        protected LifetimeWrapperBase(TProxy proxy)
        {
            this.Proxy = proxy;
        }

        /// <summary>
        /// Destructor, to disconnect from the proxy
        /// </summary>
        ~LifetimeWrapperBase()
        {
            // Runs on the finalizer thread, where an exception would end the process; none may
            // leave it.
            TProxy proxy = this.Proxy;
            // Disconnecting here ends the remote object's life, since the marshalling base never
            // lets it expire on its own.
            try
            {
                proxy.Disconnect();
            }
            catch (System.Exception)
            {
                // The remote domain may already be unloaded; nothing is left to disconnect.
            }
        }
    }
}
