/*
 * Wraps qb as an ICommunicationChannelProxy that hands out Fdt3 adapters for its communication,
 * subscription and scanning services. Each property creates its Lazy on first read and keeps the
 * result, null included, for later reads. Communication uses CreateCommunication, while
 * Subscription and Scanning use inline lambdas with the same bodies as CreateSubscription and
 * CreateScanning. Dispose releases qb when it is disposable and clears the field.
 */
using System;
using Fdt.Datatypes;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3CommunicationChannelProxyAdapter : IDisposable, Fdt.Frame.ICommunicationChannelProxy
    {
        public Fdt.Communication.ICommunication Communication
        {
            get
            {
                if (qc == null)
                {
                    qc = new Lazy<Fdt.Communication.ICommunication>(CreateCommunication);
                }
                return qc.Value;
            }
        }

        public Fdt.Communication.ISubscription Subscription
        {
            get
            {
                if (qd == null)
                {
                    // Inline factory equal to CreateSubscription. A change to how subscriptions
                    // are wrapped needs to be made in both.
                    qd = new Lazy<Fdt.Communication.ISubscription>(() =>
                    {
                        if (qb.Subscription != null)
                        {
                            return new Fdt3SubscriptionAdapter(qb.Subscription);
                        }
                        return null;
                    });
                }
                return qd.Value;
            }
        }

        public Fdt.Communication.IScanning Scanning
        {
            get
            {
                if (qe == null)
                {
                    // Inline factory equal to CreateScanning, with the same null rule.
                    qe = new Lazy<Fdt.Communication.IScanning>(() =>
                    {
                        if (qb.Scanning != null)
                        {
                            return new Fdt3ScanningAdapter(qb.Scanning);
                        }
                        return null;
                    });
                }
                return qe.Value;
            }
        }

        /// <summary>
        /// Call Dispose last. A property not read before it builds its adapter from qb, which is
        /// null afterwards. If qb is not disposable, it is neither disposed nor cleared.
        /// </summary>
        public void Dispose()
        {
            if (qb is IDisposable)
            {
                ((IDisposable)qb).Dispose();
                // Clearing the field makes a second Dispose find qb null, which is not
                // IDisposable, so the call does nothing.
                qb = null;
            }
        }

        Fdt.Communication.ICommunication CreateCommunication()
        {
            if (qb.Communication != null)
            {
                return new Fdt3CommunicationAdapter(qb.Communication);
            }
            return null;
        }

        Fdt.Communication.ISubscription CreateSubscription()
        {
            if (qb.Subscription != null)
            {
                return new Fdt3SubscriptionAdapter(qb.Subscription);
            }
            return null;
        }

        Fdt.Communication.IScanning CreateScanning()
        {
            if (qb.Scanning != null)
            {
                return new Fdt3ScanningAdapter(qb.Scanning);
            }
            return null;
        }
    }
}
