/*
 * Presents a DTM proxy that lives in another application domain as a local IDtmProxy by forwarding
 * each member to an IDtmProxyRemoteable marshaller. Simple values such as the system tag and GUI
 * label come back as they are. The type information is unwrapped from its carrier. Each sub-object
 * the marshaller hands back is itself wrapped in a matching proxy class, so callers only see local
 * interfaces, and a null from the marshaller is returned as null rather than wrapped. Disconnect
 * tolerates a peer domain that is already gone, while the other members catch nothing.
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
    /// Stands for an object's IDtmProxy in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DtmProxyProxy : ProxyBase, IDtmProxy
    {
        /// <summary>
        /// The marshaller is stored as given with no null check, so a null marshaller fails only on
        /// the first member access, with a NullReferenceException.
        /// </summary>
        internal DtmProxyProxy(IDtmProxyRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        /// <summary>
        /// Set only by the constructor; every member of the proxy goes through this reference.
        /// </summary>
        internal IDtmProxyRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            // RemotingException and AppDomainUnloadedException are swallowed so that disconnecting
            // after the other domain has unloaded, or its channel is gone, does nothing; any other
            // exception still propagates.
            try
            {
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        public Guid DtmSystemTag
        {
            get
            {
                // Each read is a fresh call into the other domain; nothing is cached on this side.
                return WrappedMarshaller.DtmSystemTag;
            }
        }

        public string DtmSystemGuiLabel
        {
            get
            {
                return WrappedMarshaller.DtmSystemGuiLabel;
            }
        }

        public TypeInfo DtmType
        {
            get
            {
                // The marshaller returns a carrier, and Get unwraps the TypeInfo it holds; a null
                // carrier yields null.
                var value = WrappedMarshaller.DtmType;
                return value == null ? null : value.Get();
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                var value = WrappedMarshaller.InstanceData;
                // A new InstanceDataProxy is built on every read, so two reads give two distinct
                // wrapper objects and reference equality between them does not hold.
                return value == null ? null : new InstanceDataProxy(value);
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                var value = WrappedMarshaller.DeviceData;
                return value == null ? null : new DeviceDataProxy(value);
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                var value = WrappedMarshaller.NetworkData;
                return value == null ? null : new NetworkDataProxy(value);
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                var value = WrappedMarshaller.ProcessData;
                return value == null ? null : new ProcessDataProxy(value);
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                var value = WrappedMarshaller.HardwareInformation;
                return value == null ? null : new HardwareInformationProxy(value);
            }
        }

        public IComparison Comparison
        {
            get
            {
                var value = WrappedMarshaller.Comparison;
                return value == null ? null : new ComparisonProxy(value);
            }
        }

        public IReporting Reporting
        {
            get
            {
                var value = WrappedMarshaller.Reporting;
                return value == null ? null : new ReportingProxy(value);
            }
        }

        public IPorts Ports
        {
            get
            {
                var value = WrappedMarshaller.Ports;
                return value == null ? null : new PortsProxy(value);
            }
        }

        public IDtmMessaging DtmMessaging
        {
            get
            {
                var value = WrappedMarshaller.DtmMessaging;
                return value == null ? null : new DtmMessagingProxy(value);
            }
        }

        public IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleId)
        {
            // The role id is passed through unchanged; a null result is returned as null,
            // otherwise the remote role access is wrapped so that its own sub-objects are proxied
            // in turn.
            var result = WrappedMarshaller.GetDtmProxyRoleAccess(roleId);
            return result == null ? null : new DtmProxyRoleAccessProxy(result);
        }

        public void Dispose()
        {
            // Dispose is forwarded as a plain remote call without the exception handling of
            // Disconnect, so a failure in the other domain reaches the caller.
            WrappedMarshaller.Dispose();
        }
    }
}
