/*
 * Presents the frame to code in this domain by handing each sub-interface out through its own
 * lifetime wrapper. Every property getter asks the proxy again, casts a non-null result to the
 * matching proxy type and wraps it. Repeated reads therefore yield new wrapper objects around
 * whatever the proxy returns. Only FdtVersion is passed back without wrapping.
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
    /// Hands out an object's IFrame in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class FrameLifetimeWrapper : LifetimeWrapperBase<FrameProxy>, IFrame
    {
        internal FrameLifetimeWrapper(FrameProxy proxy)
            : base(proxy)
        {
        }

        public IFrameUi FrameUi
        {
            get
            {
                var value = Proxy.FrameUi;
                // A null value from the proxy gives null. Otherwise the cast to FrameUiProxy
                // throws InvalidCastException if the proxy returns another IFrameUi
                // implementation. The other wrapped properties follow the same rule with their own
                // proxy types.
                return value == null ? null : new FrameUiLifetimeWrapper((FrameUiProxy)value);
            }
        }

        public ITopology Topology
        {
            get
            {
                var value = Proxy.Topology;
                return value == null ? null : new TopologyLifetimeWrapper((TopologyProxy)value);
            }
        }

        public ITrace Trace
        {
            get
            {
                var value = Proxy.Trace;
                return value == null ? null : new TraceLifetimeWrapper((TraceProxy)value);
            }
        }

        public IAuditTrail AuditTrail
        {
            get
            {
                var value = Proxy.AuditTrail;
                return value == null ? null : new AuditTrailLifetimeWrapper((AuditTrailProxy)value);
            }
        }

        public IProcessImageValidation ProcessImageValidation
        {
            get
            {
                var value = Proxy.ProcessImageValidation;
                return value == null ? null : new ProcessImageValidationLifetimeWrapper((ProcessImageValidationProxy)value);
            }
        }

        public IPhysicalTopology PhysicalTopology
        {
            get
            {
                var value = Proxy.PhysicalTopology;
                return value == null ? null : new PhysicalTopologyLifetimeWrapper((PhysicalTopologyProxy)value);
            }
        }

        public Version FdtVersion
        {
            get
            {
                // The Version object from the proxy is returned as it is.
                return Proxy.FdtVersion;
            }
        }
    }
}
