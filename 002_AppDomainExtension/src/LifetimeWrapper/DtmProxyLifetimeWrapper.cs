/*
 * Presents a DtmProxyProxy as an IDtmProxy, a narrower view than DtmLifetimeWrapper gives. It
 * exposes the system tag, GUI label and type as read-only values, plus data, hardware, comparison,
 * reporting, port and messaging parts. Each interface-valued property and GetDtmProxyRoleAccess
 * returns null when the proxy returns null. Otherwise the result is cast to the concrete proxy
 * type and wrapped in its matching lifetime wrapper. Dispose forwards to the proxy.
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
    /// Hands out an object's IDtmProxy in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DtmProxyLifetimeWrapper : LifetimeWrapperBase<DtmProxyProxy>, IDtmProxy
    {
        /// <summary>
        /// Stores the proxy through the base class, from where every member reads it as Proxy.
        /// </summary>
        internal DtmProxyLifetimeWrapper(DtmProxyProxy proxy)
            : base(proxy)
        {
        }

        public Guid DtmSystemTag
        {
            get
            {
                return Proxy.DtmSystemTag;
            }
        }

        /// <summary>
        /// Read-only here, unlike the settable label on DtmLifetimeWrapper; the value comes from
        /// the proxy on each read.
        /// </summary>
        public string DtmSystemGuiLabel
        {
            get
            {
                return Proxy.DtmSystemGuiLabel;
            }
        }

        public TypeInfo DtmType
        {
            get
            {
                return Proxy.DtmType;
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                var value = Proxy.InstanceData;
                // Null passes through. Otherwise the value is cast to InstanceDataProxy and a
                // fresh wrapper is made on every read, and the properties below repeat this with
                // their own proxy types.
                return value == null ? null : new InstanceDataLifetimeWrapper((InstanceDataProxy)value);
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                var value = Proxy.DeviceData;
                return value == null ? null : new DeviceDataLifetimeWrapper((DeviceDataProxy)value);
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                var value = Proxy.NetworkData;
                return value == null ? null : new NetworkDataLifetimeWrapper((NetworkDataProxy)value);
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                var value = Proxy.ProcessData;
                return value == null ? null : new ProcessDataLifetimeWrapper((ProcessDataProxy)value);
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                var value = Proxy.HardwareInformation;
                return value == null ? null : new HardwareInformationLifetimeWrapper((HardwareInformationProxy)value);
            }
        }

        public IComparison Comparison
        {
            get
            {
                var value = Proxy.Comparison;
                return value == null ? null : new ComparisonLifetimeWrapper((ComparisonProxy)value);
            }
        }

        public IReporting Reporting
        {
            get
            {
                var value = Proxy.Reporting;
                return value == null ? null : new ReportingLifetimeWrapper((ReportingProxy)value);
            }
        }

        public IPorts Ports
        {
            get
            {
                var value = Proxy.Ports;
                return value == null ? null : new PortsLifetimeWrapper((PortsProxy)value);
            }
        }

        public IDtmMessaging DtmMessaging
        {
            get
            {
                var value = Proxy.DtmMessaging;
                return value == null ? null : new DtmMessagingLifetimeWrapper((DtmMessagingProxy)value);
            }
        }

        public IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleId)
        {
            // The role id goes to the proxy unchanged. A non-null result that is not a
            // DtmProxyRoleAccessProxy makes the cast throw InvalidCastException, and any other
            // non-null result gets a new wrapper per call.
            var result = Proxy.GetDtmProxyRoleAccess(roleId);
            return result == null ? null : new DtmProxyRoleAccessLifetimeWrapper((DtmProxyRoleAccessProxy)result);
        }

        /// <summary>
        /// Only the proxy is disposed; wrappers already handed out by the properties above are
        /// separate objects and are not touched here.
        /// </summary>
        public void Dispose()
        {
            Proxy.Dispose();
        }
    }
}
