/*
 * Exposes a wrapped IProcessImageValidation object to another application domain by turning each
 * remoteable call into a call on that object. A validation runs as a Begin/Cancel/End triple.
 * Begin unwraps the carriers and callback holders, starts the real call and registers its
 * IAsyncResult with the base class. It then hands back a carrier, which later Cancel and End calls
 * pass in to find the same result.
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
    /// Offers an object's IProcessImageValidation across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class ProcessImageValidationMarshaller : MarshallerBase<IProcessImageValidation>, IProcessImageValidationRemoteable
    {
        internal ProcessImageValidationMarshaller(IProcessImageValidation realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// The callee-side callback holder is built first so its delegate can go into the real
        /// Begin call. The real call's state argument is null, so no caller state crosses the
        /// boundary.
        /// </summary>
        public CalleAsyncResultCarrier BeginValidateProcessImage(ParameterCarrier<ProcessImageInfo> processImageInfo, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // A null carrier or null progress holder reaches the real object as a null argument.
            var asyncResult = RealObject.BeginValidateProcessImage(processImageInfo == null ? null : processImageInfo.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // The holder is marked ready only after AddAsyncResult has produced the carrier, so
            // keep these two steps in this order.
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelValidateProcessImage(CalleAsyncResultCarrier asyncResult)
        {
            // Unlike every End method, this looks the result up with false as the second argument
            // to GetAsyncResult.
            RealObject.CancelValidateProcessImage(GetAsyncResult(asyncResult, false));
        }

        public bool EndValidateProcessImage(CalleAsyncResultCarrier asyncResult)
        {
            // The bool from the real object goes back as is, with no carrier needed for a value
            // type.
            return RealObject.EndValidateProcessImage(GetAsyncResult(asyncResult, true));
        }
    }
}
