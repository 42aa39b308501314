/*
 * Exposes device data reads, writes and data-info queries as an IDeviceData by passing each call,
 * event subscription and property read straight to the wrapped DeviceDataProxy held in Proxy.
 * Asynchronous work follows the Begin/Cancel/End pattern. The IAsyncResult that the proxy returns
 * from a Begin call reaches the caller unwrapped, and that same object must go into the matching
 * Cancel or End call, which is again forwarded to the proxy. The class adds no fields of its own,
 * so nothing is cached between calls.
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
    /// Hands out an object's IDeviceData in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DeviceDataLifetimeWrapper : LifetimeWrapperBase<DeviceDataProxy>, IDeviceData
    {
        /// <summary>
        /// The proxy is handed to LifetimeWrapperBase, which exposes it as Proxy for every member
        /// below.
        /// </summary>
        internal DeviceDataLifetimeWrapper(DeviceDataProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Handlers are attached to the proxy itself, not to this wrapper, so removal only works
        /// with the same delegate instance that was added.
        /// </summary>
        public event ModifiedInDeviceChangedEventHandler ModifiedInDeviceChanged
        {
            add
            {
                Proxy.ModifiedInDeviceChanged += value;
            }
            remove
            {
                Proxy.ModifiedInDeviceChanged -= value;
            }
        }

        /// <summary>
        /// Read from the proxy on every access with no copy kept here, so two reads can differ if
        /// the proxy's value changes in between.
        /// </summary>
        public ModificationInDevice ModifiedInDevice
        {
            get
            {
                return Proxy.ModifiedInDevice;
            }
        }

        public event DataInfoChangedEventHandler DataInfoChanged
        {
            add
            {
                Proxy.DataInfoChanged += value;
            }
            remove
            {
                Proxy.DataInfoChanged -= value;
            }
        }

        /// <summary>
        /// The proxy's IAsyncResult is returned unwrapped; keep it and pass it to CancelGetDataInfo
        /// or EndGetDataInfo.
        /// </summary>
        public IAsyncResult BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginGetDataInfo(progress, callback, asyncState);
        }

        public void CancelGetDataInfo(IAsyncResult asyncResult)
        {
            Proxy.CancelGetDataInfo(asyncResult);
        }

        public DataInfo EndGetDataInfo(IAsyncResult asyncResult)
        {
            return Proxy.EndGetDataInfo(asyncResult);
        }

        /// <summary>
        /// The request list, progress callback and state go to the proxy as given; the responses
        /// are collected later by EndRead with the IAsyncResult returned here.
        /// </summary>
        public IAsyncResult BeginRead(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginRead(readRequests, progress, callback, asyncState);
        }

        public void CancelRead(IAsyncResult asyncResult)
        {
            Proxy.CancelRead(asyncResult);
        }

        public FdtList<ResponseInfo> EndRead(IAsyncResult asyncResult)
        {
            return Proxy.EndRead(asyncResult);
        }

        /// <summary>
        /// Same shape as BeginRead: the returned IAsyncResult belongs to the proxy and must be
        /// passed to CancelWrite or EndWrite.
        /// </summary>
        public IAsyncResult BeginWrite(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginWrite(writeRequests, progress, callback, asyncState);
        }

        public void CancelWrite(IAsyncResult asyncResult)
        {
            Proxy.CancelWrite(asyncResult);
        }

        public FdtList<ResponseInfo> EndWrite(IAsyncResult asyncResult)
        {
            return Proxy.EndWrite(asyncResult);
        }
    }
}
