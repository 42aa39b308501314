/*
 * Exposes an IFrame object to another application domain. Each service property reads the matching
 * property of the wrapped frame and, when that value is not null, wraps it in the marshaller for
 * its interface, so the remote side only ever sees marshallers. FdtVersion is returned directly.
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
    /// Offers an object's IFrame across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class FrameMarshaller : MarshallerBase<IFrame>, IFrameRemoteable
    {
        internal FrameMarshaller(IFrame realObject)
            : base(realObject)
        {
        }

        public IFrameUiRemoteable FrameUi
        {
            get
            {
                var value = RealObject.FrameUi;
                // Null stays null; otherwise every read builds a new FrameUiMarshaller, so
                // repeated reads give distinct proxies over the same frame UI and nothing is
                // cached. The five properties below follow the same rule.
                return value == null ? null : new FrameUiMarshaller(value);
            }
        }

        public ITopologyRemoteable Topology
        {
            get
            {
                var value = RealObject.Topology;
                return value == null ? null : new TopologyMarshaller(value);
            }
        }

        public ITraceRemoteable Trace
        {
            get
            {
                var value = RealObject.Trace;
                return value == null ? null : new TraceMarshaller(value);
            }
        }

        public IAuditTrailRemoteable AuditTrail
        {
            get
            {
                var value = RealObject.AuditTrail;
                return value == null ? null : new AuditTrailMarshaller(value);
            }
        }

        public IProcessImageValidationRemoteable ProcessImageValidation
        {
            get
            {
                var value = RealObject.ProcessImageValidation;
                return value == null ? null : new ProcessImageValidationMarshaller(value);
            }
        }

        public IPhysicalTopologyRemoteable PhysicalTopology
        {
            get
            {
                var value = RealObject.PhysicalTopology;
                return value == null ? null : new PhysicalTopologyMarshaller(value);
            }
        }

        public Version FdtVersion
        {
            get
            {
                // The Version object is returned as it is, with no carrier or marshaller around
                // it.
                return RealObject.FdtVersion;
            }
        }
    }
}
