/*
 * Exposes an ICommunicationChannelProxy object to another application domain. Its communication,
 * subscription and scanning parts are handed out as marshallers of their own, and its supported
 * protocol list as a carrier.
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
using AppDomainExtension.LifetimeWrapper;
using AppDomainExtension.Marshaller;

namespace AppDomainExtension
{
    /// <summary>
    /// Offers an object's ICommunicationChannelProxy across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class CommunicationChannelProxyMarshaller : MarshallerBase<ICommunicationChannelProxy>, ICommunicationChannelProxyRemoteable
    {
        internal CommunicationChannelProxyMarshaller(ICommunicationChannelProxy realObject)
            : base(realObject)
        {
        }

        public ICommunicationRemoteable Communication
        {
            get
            {
                var value = RealObject.Communication;
                // A missing part yields null. Otherwise a new CommunicationMarshaller is made on
                // every read, so repeated reads give different marshaller objects around the same
                // real object.
                return value == null ? null : new CommunicationMarshaller(value);
            }
        }

        public ISubscriptionRemoteable Subscription
        {
            get
            {
                var value = RealObject.Subscription;
                // Same rule as Communication: null stays null, and anything else gets a new
                // SubscriptionMarshaller on each read.
                return value == null ? null : new SubscriptionMarshaller(value);
            }
        }

        public IScanningRemoteable Scanning
        {
            get
            {
                var value = RealObject.Scanning;
                // Scanning follows the same pattern, with a new ScanningMarshaller per read.
                return value == null ? null : new ScanningMarshaller(value);
            }
        }

        public ParameterCarrier<FdtList<BusCategory>> SupportedProtocols
        {
            get
            {
                var value = RealObject.SupportedProtocols;
                // The protocol list is read on every access and packed into a new carrier instead
                // of being wrapped in a marshaller.
                return ParameterCarrierFactory.Create(value);
            }
        }
    }
}
