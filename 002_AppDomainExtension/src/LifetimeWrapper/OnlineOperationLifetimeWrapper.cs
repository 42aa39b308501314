/*
 * Exposes IOnlineOperation by forwarding each event, property and method to the proxy held by
 * LifetimeWrapperBase, with no state of its own. Reading data, writing data and reading status
 * each run as a Begin call whose IAsyncResult the caller later passes to the matching End, and to
 * Cancel where one exists. The wrapper never inspects these objects or checks call order, so any
 * ordering rule is the proxy's.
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
    /// Hands out an object's IOnlineOperation in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class OnlineOperationLifetimeWrapper : LifetimeWrapperBase<OnlineOperationProxy>, IOnlineOperation
    {
        internal OnlineOperationLifetimeWrapper(OnlineOperationProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Handlers are added to and removed from the proxy's event directly, so unsubscribing must
        /// pass the same delegate instance that was subscribed.
        /// </summary>
        public event DeviceStatusChangedEventHandler DeviceStatusChanged
        {
            add
            {
                Proxy.DeviceStatusChanged += value;
            }
            remove
            {
                Proxy.DeviceStatusChanged -= value;
            }
        }

        /// <summary>
        /// Read from the proxy on every access; nothing is cached here.
        /// </summary>
        public SupportedTransfer SupportedTransfers
        {
            get
            {
                return Proxy.SupportedTransfers;
            }
        }

        /// <summary>
        /// The returned IAsyncResult comes straight from the proxy and is the token for the
        /// matching Cancel and End below.
        /// </summary>
        public IAsyncResult BeginReadDataFromDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginReadDataFromDevice(progress, callback, asyncState);
        }

        public void CancelReadDataFromDevice(IAsyncResult asyncResult)
        {
            Proxy.CancelReadDataFromDevice(asyncResult);
        }

        public void EndReadDataFromDevice(IAsyncResult asyncResult)
        {
            Proxy.EndReadDataFromDevice(asyncResult);
        }

        /// <summary>
        /// Uses the same Begin, Cancel, End pattern as the read operation.
        /// </summary>
        public IAsyncResult BeginWriteDataToDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginWriteDataToDevice(progress, callback, asyncState);
        }

        public void CancelWriteDataToDevice(IAsyncResult asyncResult)
        {
            Proxy.CancelWriteDataToDevice(asyncResult);
        }

        public void EndWriteDataToDevice(IAsyncResult asyncResult)
        {
            Proxy.EndWriteDataToDevice(asyncResult);
        }

        /// <summary>
        /// Status reading has no Cancel member in this wrapper; only Begin and End are forwarded.
        /// </summary>
        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginReadDeviceStatus(progress, callback, asyncState);
        }

        public DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult)
        {
            // Returns the proxy's DeviceStatus as is, with no conversion.
            return Proxy.EndReadDeviceStatus(asyncResult);
        }
    }
}
