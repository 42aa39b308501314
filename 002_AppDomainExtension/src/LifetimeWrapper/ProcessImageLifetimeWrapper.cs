/*
 * Exposes IProcessImage by forwarding each event, property and method to the proxy held by
 * LifetimeWrapperBase, with no state kept here. Reading and writing a process image each start
 * with a Begin call whose IAsyncResult later goes to the matching End; only reading also has a
 * Cancel. BusMasterInfo is read and written straight through to the proxy, and SetIOSignalInfo is
 * a single synchronous call.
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
    /// Hands out an object's IProcessImage in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class ProcessImageLifetimeWrapper : LifetimeWrapperBase<ProcessImageProxy>, IProcessImage
    {
        internal ProcessImageLifetimeWrapper(ProcessImageProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Handlers attach to the proxy's event directly; unsubscribing requires the same delegate
        /// instance.
        /// </summary>
        public event ProcessImageChangedEventHandler ProcessImageChanged
        {
            add
            {
                Proxy.ProcessImageChanged += value;
            }
            remove
            {
                Proxy.ProcessImageChanged -= value;
            }
        }

        /// <summary>
        /// Both accessors go to the proxy on every use, so a value read here reflects the proxy's
        /// current value, not a copy held by the wrapper.
        /// </summary>
        public FdtList<BusMasterInfo> BusMasterInfo
        {
            get
            {
                return Proxy.BusMasterInfo;
            }
            set
            {
                Proxy.BusMasterInfo = value;
            }
        }

        /// <summary>
        /// The master id string is passed through unchanged and chooses which master's image the
        /// proxy reads.
        /// </summary>
        public IAsyncResult BeginGetProcessImageInfo(string masterId, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginGetProcessImageInfo(masterId, progress, callback, asyncState);
        }

        public void CancelGetProcessImageInfo(IAsyncResult asyncResult)
        {
            Proxy.CancelGetProcessImageInfo(asyncResult);
        }

        public ProcessImageInfo EndGetProcessImageInfo(IAsyncResult asyncResult)
        {
            return Proxy.EndGetProcessImageInfo(asyncResult);
        }

        /// <summary>
        /// Writing has no Cancel member here; once started it can only be finished with
        /// EndSetProcessImageInfo.
        /// </summary>
        public IAsyncResult BeginSetProcessImageInfo(string masterId, ProcessImageInfo processImageDescription, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginSetProcessImageInfo(masterId, processImageDescription, progress, callback, asyncState);
        }

        public void EndSetProcessImageInfo(IAsyncResult asyncResult)
        {
            Proxy.EndSetProcessImageInfo(asyncResult);
        }

        /// <summary>
        /// Unlike the same-named method on IProcessData, this overload takes no protocol Guid; its
        /// three arguments go to the proxy in order.
        /// </summary>
        public void SetIOSignalInfo(string id, string frameApplicationTag, bool isLocked)
        {
            Proxy.SetIOSignalInfo(id, frameApplicationTag, isLocked);
        }
    }
}
