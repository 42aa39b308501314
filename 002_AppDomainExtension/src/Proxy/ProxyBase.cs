/*
 * Base for remoting proxies: each instance gets a new Guid when constructed and a lease that never
 * expires.
 */
using System;

namespace AppDomainExtension.Proxy
{
    internal abstract class ProxyBase : MarshalByRefObject
    {
        public Guid Id { get; private set; }

        protected ProxyBase()
        {
            Id = Guid.NewGuid();
        }

        public abstract void Disconnect();

        public override object InitializeLifetimeService()
        {
            return null;
        }
    }
}
