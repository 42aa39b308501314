/*
 * Exposes a channel proxy's Communication, Subscription and Scanning members, each wrapped in this
 * layer's adapter. Each wrapper is built on first read through a Lazy and cached. A null inner
 * member gives a cached null. Communication uses a named factory, while Subscription and Scanning
 * use inline lambdas with the same logic.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CommunicationChannelProxyAdapter : Fdt.Frame.ICommunicationChannelProxy
    {
        public Fdt.Communication.ICommunication Communication
        {
            get
            {
                // The Lazy is created on first access and its value is reused from then on, so
                // changes to the inner proxy afterwards are not seen.
                if (_communicationLazy == null)
                {
                    _communicationLazy = new Lazy<Fdt.Communication.ICommunication>(CreateCommunication);
                }
                return _communicationLazy.Value;
            }
        }

        public Fdt.Communication.ISubscription Subscription
        {
            get
            {
                if (_subscriptionLazy == null)
                {
                    // The lambda runs only when Value is first read. It wraps the inner
                    // Subscription or yields null.
                    _subscriptionLazy = new Lazy<Fdt.Communication.ISubscription>(() =>
                    {
                        if (adaptedInterface.Subscription != null)
                            return new SubscriptionAdapter(adaptedInterface.Subscription);
                        return null;
                    });
                }

                return _subscriptionLazy.Value;
            }
        }

        public Fdt.Communication.IScanning Scanning
        {
            get
            {
                if (_scanningLazy == null)
                {
                    // This Lazy works like the Subscription one: wrap the inner Scanning or yield
                    // null, once.
                    _scanningLazy = new Lazy<Fdt.Communication.IScanning>(() =>
                    {
                        if (adaptedInterface.Scanning != null)
                            return new ScanningAdapter(adaptedInterface.Scanning);
                        return null;
                    });
                }
                return _scanningLazy.Value;
            }
        }

        /// <summary>
        /// Reads the inner Communication twice: once for the null test and once to wrap it.
        /// </summary>
        private Fdt.Communication.ICommunication CreateCommunication()
        {
            if (adaptedInterface.Communication != null)
                return new CommunicationAdapter(adaptedInterface.Communication);
            return null;
        }
    }
}
