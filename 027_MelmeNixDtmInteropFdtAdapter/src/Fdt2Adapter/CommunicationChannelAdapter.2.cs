/*
 * Exposes the communication, subscription, scanning and sub-topology facets of an external
 * communication channel as adapter objects, each built on first access. Every property follows the
 * same pattern. On its first read it installs a Lazy whose factory checks the external facet and
 * either wraps it or yields null. Later reads return that cached result.
 */
using System;
using Fdt.Communication;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CommunicationChannelAdapter : ICommunicationChannel
    {
        public ICommunication Communication
        {
            get
            {
                if (_lazyCommunication == null)
                {
                    _lazyCommunication = new Lazy<ICommunication>(()=>
                    {
                        // The external property is read twice, once for the null test and once for
                        // the wrapper. A null result is cached like any other value, so a facet
                        // that appears on the external channel later is not picked up by this
                        // adapter.
                        return _externalCommunicationChannel.Communication == null ? null : new CommunicationAdapter(_externalCommunicationChannel.Communication);
                    });
                }
                // Value runs the factory only on its first call. Every later call returns the same
                // wrapper instance, or null.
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
                        return _externalCommunicationChannel.Subscription == null ? null : new SubscriptionAdapter(_externalCommunicationChannel.Subscription);
                    });
                }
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
                        // Same pattern as Communication: the scanning facet is wrapped once and
                        // the result, including null, is kept for later reads.
                        return _externalCommunicationChannel.Scanning == null ? null : new ScanningAdapter(_externalCommunicationChannel.Scanning);
                    });
                }
                return _lazyScanning.Value;
            }
        }

        public ISubTopology SubTopology
        {
            get
            {
                if (_lazySubTopology == null)
                {
                    _lazySubTopology = new Lazy<ISubTopology>(()=>
                    {
                        // The sub-topology facet has no counterpart on the proxy adapter. This one
                        // is wrapped and cached like the others.
                        return _externalCommunicationChannel.SubTopology == null ? null : new SubTopologyAdapter(_externalCommunicationChannel.SubTopology);
                    });
                }
                return _lazySubTopology.Value;
            }
        }
    }
}
