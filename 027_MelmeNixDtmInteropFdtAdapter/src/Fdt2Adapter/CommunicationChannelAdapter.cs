/*
 * Exposes a communication channel's four sub-interfaces, each wrapped in this layer's adapter.
 * Every property builds its Lazy on first read, and the Lazy calls a private factory that wraps
 * the inner channel's matching member. The value is then cached for the adapter's lifetime. When
 * the inner member is null the factory returns null, and that null is cached too.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class CommunicationChannelAdapter : Fdt.Communication.ICommunicationChannel
    {
        public Fdt.Communication.ICommunication Communication
        {
            get
            {
                // The Lazy is only built here, on first access. Its result, adapter or null, is
                // then reused even if the inner channel later exposes a different object.
                if (_communicationLazy == null)
                {
                    _communicationLazy = new Lazy<Fdt.Communication.ICommunication>(CreateCommunication);
                }
                return _communicationLazy.Value;
            }
        }

        /// <summary>
        /// Follows the same first-read caching as Communication, using CreateSubscription.
        /// </summary>
        public Fdt.Communication.ISubscription Subscription
        {
            get
            {
                if (_subscriptionLazy == null)
                {
                    _subscriptionLazy = new Lazy<Fdt.Communication.ISubscription>(CreateSubscription);
                }

                return _subscriptionLazy.Value;
            }
        }

        /// <summary>
        /// Follows the same first-read caching, using CreateScanning.
        /// </summary>
        public Fdt.Communication.IScanning Scanning
        {
            get
            {
                if (_scanningLazy == null)
                {
                    _scanningLazy = new Lazy<Fdt.Communication.IScanning>(CreateScanning);
                }
                return _scanningLazy.Value;
            }
        }

        /// <summary>
        /// Follows the same first-read caching, using CreateSubTopology.
        /// </summary>
        public Fdt.Communication.ISubTopology SubTopology
        {
            get
            {
                if (_subTopologyLazy == null)
                {
                    _subTopologyLazy = new Lazy<Fdt.Communication.ISubTopology>(CreateSubTopology);
                }
                return _subTopologyLazy.Value;
            }
        }

        /// <summary>
        /// Reads the inner Communication twice: once to test for null and once to wrap it.
        /// </summary>
        private Fdt.Communication.ICommunication CreateCommunication()
        {
            if (adaptedInterface.Communication != null)
                return new CommunicationAdapter(adaptedInterface.Communication);
            return null;
        }

        /// <summary>
        /// Wraps the inner Subscription in a SubscriptionAdapter, or returns null when the inner
        /// channel has none.
        /// </summary>
        private Fdt.Communication.ISubscription CreateSubscription()
        {
            if (adaptedInterface.Subscription != null)
                return new SubscriptionAdapter(adaptedInterface.Subscription);
            return null;
        }

        /// <summary>
        /// Wraps the inner Scanning in a ScanningAdapter, or returns null when it is absent.
        /// </summary>
        private Fdt.Communication.IScanning CreateScanning()
        {
            if (adaptedInterface.Scanning != null)
                return new ScanningAdapter(adaptedInterface.Scanning);
            return null;
        }

        /// <summary>
        /// Wraps the inner SubTopology in a SubTopologyAdapter, or returns null when it is absent.
        /// </summary>
        private Fdt.Communication.ISubTopology CreateSubTopology()
        {
            if (adaptedInterface.SubTopology != null)
                return new SubTopologyAdapter(adaptedInterface.SubTopology);
            return null;
        }
    }
}
