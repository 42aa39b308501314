/*
 * Wraps a frame object that lives in another application domain, reached through an
 * IFrameRemoteable marshaller, and exposes it here as a local IFrame. Each service property asks
 * the marshaller for that service's remoteable and wraps it in the matching proxy type. Callers
 * can then walk the frame's services as ordinary interfaces, while every call still crosses the
 * domain boundary. Disconnect releases only this frame's marshaller; the proxies handed out by the
 * properties are separate objects with their own Disconnect.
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
using AppDomainExtension.Proxy;

namespace AppDomainExtension
{
    /// <summary>
    /// Stands for an object's IFrame in another application domain and calls it through its marshaller.
    /// </summary>
    internal class FrameProxy : ProxyBase, IFrame
    {
        /// <summary>
        /// The marshaller is stored as given, with no null check, so a null marshaller only fails
        /// at the first member call.
        /// </summary>
        internal FrameProxy(IFrameRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IFrameRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Only RemotingException and AppDomainUnloadedException are swallowed here; any
                // other exception from the marshaller still reaches the caller.
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        /// <summary>
        /// Each read asks the marshaller again and builds a new FrameUiProxy, so two reads never
        /// return the same proxy object, and a null from the marshaller stays null. The other
        /// service properties below follow the same pattern with their own proxy types.
        /// </summary>
        public IFrameUi FrameUi
        {
            get
            {
                var value = WrappedMarshaller.FrameUi;
                return value == null ? null : new FrameUiProxy(value);
            }
        }

        public ITopology Topology
        {
            get
            {
                var value = WrappedMarshaller.Topology;
                return value == null ? null : new TopologyProxy(value);
            }
        }

        public ITrace Trace
        {
            get
            {
                var value = WrappedMarshaller.Trace;
                return value == null ? null : new TraceProxy(value);
            }
        }

        public IAuditTrail AuditTrail
        {
            get
            {
                var value = WrappedMarshaller.AuditTrail;
                return value == null ? null : new AuditTrailProxy(value);
            }
        }

        public IProcessImageValidation ProcessImageValidation
        {
            get
            {
                var value = WrappedMarshaller.ProcessImageValidation;
                return value == null ? null : new ProcessImageValidationProxy(value);
            }
        }

        public IPhysicalTopology PhysicalTopology
        {
            get
            {
                var value = WrappedMarshaller.PhysicalTopology;
                return value == null ? null : new PhysicalTopologyProxy(value);
            }
        }

        /// <summary>
        /// Returned as the marshaller gives it, with no proxy or carrier around it.
        /// </summary>
        public Version FdtVersion
        {
            get
            {
                return WrappedMarshaller.FdtVersion;
            }
        }
    }
}
