/*
 * Presents a communication channel proxy through adapters for its communication, subscription and
 * scanning facets. Each facet is created through a Lazy on first read and then cached, using the
 * same pattern as the channel adapter.
 */
using System;
using Fdt.Communication;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CommunicationChannelProxyAdapter : ICommunicationChannelProxy
    {
        public ICommunication Communication
        {
            get
            {
                if (_lazyCommunication == null)
                {
                    _lazyCommunication = new Lazy<ICommunication>(()=>
                    {
                        // A null facet on the proxy is cached as null, so a facet the proxy gains
                        // later is not seen through this property.
                        return _externalCommunicationChannelProxy.Communication == null ? null : new CommunicationAdapter(_externalCommunicationChannelProxy.Communication);
                    });
                }
                return _lazyCommunication.Value;
            }
        }

        public ISubscription Subscription
        {
            get
            {
                if (_lazySubscription == null)
                {
                    _lazySubscription = new Lazy<ISubscription>(()=>
                    {
                        return _externalCommunicationChannelProxy.Subscription == null ? null : new SubscriptionAdapter(_externalCommunicationChannelProxy.Subscription);
                    });
                }
                // Subscription follows the same first-read wrapping; repeated reads share one
                // SubscriptionAdapter.
                return _lazySubscription.Value;
            }
        }

        public IScanning Scanning
        {
            get
            {
                if (_lazyScanning == null)
                {
                    _lazyScanning = new Lazy<IScanning>(()=>
                    {
                        return _externalCommunicationChannelProxy.Scanning == null ? null : new ScanningAdapter(_externalCommunicationChannelProxy.Scanning);
                    });
                }
                return _lazyScanning.Value;
            }
        }
    }
}
