/*
 * Implements ICommunicationChannelProxy by forwarding to a CommunicationChannelProxyProxy and
 * wrapping each interface-typed result in its matching lifetime wrapper. Communication,
 * Subscription and Scanning each return a new wrapper around the concrete proxy the inner object
 * returns, while SupportedProtocols is returned as is. Nothing is cached, so each property read
 * creates a fresh wrapper.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using AppDomainExtension.Carriers.AbortCallback;
using AppDomainExtension.Carriers.AsyncCallback;
using AppDomainExtension.Carriers.AsyncResult;
using AppDomainExtension.Carriers.CancelEvent;
using AppDomainExtension.Carriers.CloseMeRequest;
using AppDomainExtension.Carriers.FdtProgress;
using AppDomainExtension.Carriers.Parameter;
using AppDomainExtension.Carriers.SubscriptionCallback;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Comparison;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;

namespace AppDomainExtension.LifetimeWrapper
{
    /// <summary>
    /// Hands out an object's ICommunicationChannelProxy in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class CommunicationChannelProxyLifetimeWrapper : LifetimeWrapperBase<CommunicationChannelProxyProxy>, ICommunicationChannelProxy
    {
        internal CommunicationChannelProxyLifetimeWrapper(CommunicationChannelProxyProxy proxy)
            : base(proxy)
        {
        }

        public ICommunication Communication
        {
            get
            {
                var value = Proxy.Communication;
                // Null passes through as null, and a non-null value must be a CommunicationProxy
                // or the cast throws InvalidCastException. Two reads return two distinct wrapper
                // objects, so reference equality between reads does not hold.
                return value == null ? null : new CommunicationLifetimeWrapper((CommunicationProxy)value);
            }
        }

        public ISubscription Subscription
        {
            get
            {
                var value = Proxy.Subscription;
                // Same null and cast rule as Communication, with SubscriptionProxy as the required
                // type.
                return value == null ? null : new SubscriptionLifetimeWrapper((SubscriptionProxy)value);
            }
        }

        public IScanning Scanning
        {
            get
            {
                var value = Proxy.Scanning;
                // Same null and cast rule, with ScanningProxy as the required type.
                return value == null ? null : new ScanningLifetimeWrapper((ScanningProxy)value);
            }
        }

        public FdtList<BusCategory> SupportedProtocols
        {
            get
            {
                // Returned without wrapping.
                return Proxy.SupportedProtocols;
            }
        }
    }
}
