/*
 * Exposes a role-restricted view of a DTM proxy from another application domain as a local
 * IDtmProxyRoleAccess, forwarding each member to an IDtmProxyRoleAccessRemoteable marshaller.
 * Every data interface the marshaller returns, from device and instance data to comparison and
 * reporting, is wrapped in its matching proxy, and null is passed through unwrapped.
 * DtmProxyProxy.GetDtmProxyRoleAccess creates one of these for each non-null role access it
 * receives.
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
    /// Stands for an object's IDtmProxyRoleAccess in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DtmProxyRoleAccessProxy : ProxyBase, IDtmProxyRoleAccess
    {
        /// <summary>
        /// Keeps the marshaller as given; nothing is checked or called until a member is used.
        /// </summary>
        internal DtmProxyRoleAccessProxy(IDtmProxyRoleAccessRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IDtmProxyRoleAccessRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            // Only the two exceptions that signal an unloaded or unreachable domain are swallowed,
            // so teardown after unload does not throw, while other failures still do.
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

        public IDeviceData DeviceData
        {
            get
            {
                var value = WrappedMarshaller.DeviceData;
                // Every read calls across the domain and wraps the result in a new
                // DeviceDataProxy; a null result stays null instead of producing a wrapper around
                // nothing.
                return value == null ? null : new DeviceDataProxy(value);
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                var value = WrappedMarshaller.InstanceData;
                return value == null ? null : new InstanceDataProxy(value);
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

        public IComparison Comparison
        {
            get
            {
                // Comparison and reporting follow the same rule: one remote call and one new
                // wrapper per read.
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

        public void Dispose()
        {
            // Forwarded as a remote call without catching anything, unlike Disconnect.
            WrappedMarshaller.Dispose();
        }
    }
}
