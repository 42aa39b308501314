/*
 * Exposes four services of ps as Fdt3 adapters: communication, subscription, scanning and
 * sub-topology. Each property builds a Lazy on first read whose factory is the matching Create
 * method. That factory wraps the ps member, or gives null if ps lacks it. The value, null
 * included, is then fixed for this object.
 */
using System;
using Fdt.Dtm.Channels;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3CommunicationChannelAdapter : Fdt.Communication.ICommunicationChannel
    {
        public Fdt.Communication.ICommunication Communication
        {
            get
            {
                // Lazy creation means repeated reads of Communication return one
                // Fdt3CommunicationAdapter. A null from ps.Communication at first read is kept
                // even if ps later has one.
                if (pt == null)
                {
                    pt = new Lazy<Fdt.Communication.ICommunication>(CreateCommunication);
                }
                return pt.Value;
            }
        }

        public Fdt.Communication.ISubscription Subscription
        {
            get
            {
                // Same pattern, with CreateSubscription as factory.
                if (pu == null)
                {
                    pu = new Lazy<Fdt.Communication.ISubscription>(CreateSubscription);
                }
                return pu.Value;
            }
        }

        public Fdt.Communication.IScanning Scanning
        {
            get
            {
                if (pv == null)
                {
                    pv = new Lazy<Fdt.Communication.IScanning>(CreateScanning);
                }
                return pv.Value;
            }
        }

        public Fdt.Communication.ISubTopology SubTopology
        {
            get
            {
                if (pw == null)
                {
                    pw = new Lazy<Fdt.Communication.ISubTopology>(CreateSubTopology);
                }
                return pw.Value;
            }
        }

        /// <summary>
        /// Returning null rather than an adapter around null lets callers test Communication for
        /// null to see that ps has none.
        /// </summary>
        Fdt.Communication.ICommunication CreateCommunication()
        {
            if (ps.Communication != null)
            {
                return new Fdt3CommunicationAdapter(ps.Communication);
            }
            return null;
        }

        Fdt.Communication.ISubscription CreateSubscription()
        {
            if (ps.Subscription != null)
            {
                return new Fdt3SubscriptionAdapter(ps.Subscription);
            }
            return null;
        }

        Fdt.Communication.IScanning CreateScanning()
        {
            if (ps.Scanning != null)
            {
                return new Fdt3ScanningAdapter(ps.Scanning);
            }
            return null;
        }

        /// <summary>
        /// Null when ps has no sub-topology, so users of SubTopology must check for null before
        /// calling into it.
        /// </summary>
        Fdt.Communication.ISubTopology CreateSubTopology()
        {
            if (ps.SubTopology != null)
            {
                return new Fdt3SubTopologyAdapter(ps.SubTopology);
            }
            return null;
        }
    }
}
