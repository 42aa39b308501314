/*
 * Exposes the asynchronous network-info validation of an object in this domain to another domain.
 * Begin starts the real operation and records its IAsyncResult in the table shared by all
 * marshallers, then returns only the carrier that holds its id. Cancel and End later resolve that
 * id. Cancel leaves the entry in place so the call can still be ended. End removes the entry, so
 * ending the same carrier a second time raises ArgumentException.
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
    /// Offers an object's INetworkInfoValidation across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class NetworkInfoValidationMarshaller : MarshallerBase<INetworkInfoValidation>, INetworkInfoValidationRemoteable
    {
        internal NetworkInfoValidationMarshaller(INetworkInfoValidation realObject)
            : base(realObject)
        {
        }

        public CalleAsyncResultCarrier BeginValidateNetworkInfo(ParameterCarrier<NetworkDataInfo> networkInfo, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // A null progress holder becomes a null progress callback, and a null info carrier
            // becomes a null argument. The state object passed to the real call is always null.
            var asyncResult = RealObject.BeginValidateNetworkInfo(networkInfo == null ? null : networkInfo.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            // The result is recorded before SetReady is called, so the id is already in the shared
            // table by the time the callback holder is marked ready. Keep this order.
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelValidateNetworkInfo(CalleAsyncResultCarrier asyncResult)
        {
            // Passing false keeps the entry, so an End call after a cancel still finds it.
            RealObject.CancelValidateNetworkInfo(GetAsyncResult(asyncResult, false));
        }

        public bool EndValidateNetworkInfo(CalleAsyncResultCarrier asyncResult)
        {
            // Passing true removes the entry before the real End runs, so the entry is gone even
            // if End throws.
            return RealObject.EndValidateNetworkInfo(GetAsyncResult(asyncResult, true));
        }
    }
}
