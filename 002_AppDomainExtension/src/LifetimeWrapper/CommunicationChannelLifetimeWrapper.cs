/*
 * Exposes a CommunicationChannelProxy as an ICommunicationChannel. Each getter reads the matching
 * proxy member and, when it is non-null, returns it inside a new lifetime wrapper of the matching
 * kind. The base class finalizer then disconnects that inner proxy once the wrapper is collected,
 * as it does for this channel's own proxy. Null members pass through as null, and the protocol
 * list is returned as the proxy gives it.
 */
using Fdt.Communication;

namespace AppDomainExtension.LifetimeWrapper
{
    /* Source: Fdt.Datatypes/Services/Communication/CommunicationChannel.cs */

internal class CommunicationChannelLifetimeWrapper : LifetimeWrapperBase<CommunicationChannelProxy>, ICommunicationChannel
{
    /// <summary>
    /// The base class stores the proxy and disconnects it from its finalizer.
    /// </summary>
    internal CommunicationChannelLifetimeWrapper(CommunicationChannelProxy proxy)
        : base(proxy)
    {
    }
    
    /// <summary>
    /// The ICommunication of this CommunicationChannel
    /// </summary>
    public ICommunication Communication
    {
        get
        {
            // Every read builds a fresh wrapper, so two reads yield two distinct objects around
            // the same proxy. The cast throws if the proxy's value is not a CommunicationProxy.
            var item = this.Proxy.Communication;
            if (item != null)
            {
                return new CommunicationLifetimeWrapper((CommunicationProxy)item);
            }
            else
            {
                return null;
            }
        }
    }

    /// <summary>
    /// The ISubscription of this CommunicationChannel
    /// </summary>
    public ISubscription Subscription
    {
        get
        {
            var item = this.Proxy.Subscription;
            if (item != null)
            {
                return new SubscriptionLifetimeWrapper((SubscriptionProxy)item);
            }
            else
            {
                return null;
            }
        }
    }

    /// <summary>
    /// The IScanning of this CommunicationChannel
    /// </summary>
    public IScanning Scanning
    {
        get
        {
            var item = this.Proxy.Scanning;
            if (item != null)
            {
                return new ScanningLifetimeWrapper((ScanningProxy)item);
            }
            else
            {
                return null;
            }
        }
    }

    /// <summary>
    /// A SubTopology of this CommunicationChannel
    /// </summary>
    public ISubTopology SubTopology
    {
        get
        {
            var item = this.Proxy.SubTopology;
            if (item != null)
            {
                return new SubTopologyLifetimeWrapper((SubTopologyProxy)item);
            }
            else
            {
                return null;
            }
        }
    }

    /// <summary>
    /// Protocols supported by the communication channel
    /// </summary>
    public Fdt.FdtList<Fdt.BusCategory> SupportedProtocols
    {
        get
        {
            return this.Proxy.SupportedProtocols;
        }
    }

}


/* Source: Fdt.Datatypes/Services/Communication/CommunicationChannel.cs */

}    /* namespace AppDomainExtension.LifetimeWrapper */
