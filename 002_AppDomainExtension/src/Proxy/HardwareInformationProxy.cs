/*
 * Forwards a hardware scan on a given protocol to an IHardwareInformationRemoteable marshaller in
 * another domain, using a Begin/Cancel/End carrier scheme. Begin wraps the optional progress
 * callback and the completion callback in caller-side holders. Cancel and End unwrap the
 * caller-side async result so the marshaller receives its own. End also unwraps the returned scan
 * info from its parameter carrier.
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
    /// Stands for an object's IHardwareInformation in another application domain and calls it through its marshaller.
    /// </summary>
    internal class HardwareInformationProxy : ProxyBase, IHardwareInformation
    {
        internal HardwareInformationProxy(IHardwareInformationRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IHardwareInformationRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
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

        public IAsyncResult BeginHardwareScan(Guid protocolId, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A null completion callback becomes an empty delegate before it is wrapped.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The protocol id is passed as is. A null progress callback stays null; otherwise its
            // holder also keeps asyncState alongside it.
            var calleeAsyncResult = WrappedMarshaller.BeginHardwareScan(protocolId, progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelHardwareScan(IAsyncResult asyncResult)
        {
            // Takes the carrier returned by BeginHardwareScan; any other IAsyncResult type fails
            // the cast with InvalidCastException.
            WrappedMarshaller.CancelHardwareScan(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public DeviceScanInfo EndHardwareScan(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndHardwareScan(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            // A null carrier from the marshaller gives a null DeviceScanInfo.
            return result == null ? null : result.Get();
        }
    }
}
