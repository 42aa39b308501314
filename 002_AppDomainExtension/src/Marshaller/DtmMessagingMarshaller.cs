/*
 * Lets another application domain use an IDtmMessaging object by forwarding each call to the
 * wrapped real object. Outgoing values are wrapped by ParameterCarrierFactory, and incoming
 * carriers are unwrapped with Get. Sending follows the Begin/End pattern: BeginSendMessages
 * returns a carrier for the real async result, and CancelSendMessages or EndSendMessages maps that
 * carrier back through the base class.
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
    /// Offers an object's IDtmMessaging across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DtmMessagingMarshaller : MarshallerBase<IDtmMessaging>, IDtmMessagingRemoteable
    {
        internal DtmMessagingMarshaller(IDtmMessaging realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// The real object is read again on every access and its result is wrapped fresh; nothing
        /// is cached here.
        /// </summary>
        public ParameterCarrier<DtmMessageTypes> PrivateMessageTypes
        {
            get
            {
                var value = RealObject.PrivateMessageTypes;
                return ParameterCarrierFactory.Create(value);
            }
        }

        public CalleAsyncResultCarrier BeginSendMessages(ParameterCarrier<FdtList<DtmRequestMessage>> requests, CallerFdtProgressCallbackHolder<FdtList<DtmResponseMessage>> progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // A null requests carrier or a null progress holder reaches the real call as null
            // rather than being unwrapped. The callback holder is always passed, and the trailing
            // null is the async state argument.
            var asyncResult = RealObject.BeginSendMessages(requests == null ? null : requests.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder<FdtList<DtmResponseMessage>>(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // The holder is marked ready only after AddAsyncResult has produced the carrier; keep
            // this order, because the real operation may finish and call back before this method
            // returns.
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelSendMessages(CalleAsyncResultCarrier asyncResult)
        {
            // Cancel passes false to GetAsyncResult, while EndSendMessages passes true.
            RealObject.CancelSendMessages(GetAsyncResult(asyncResult, false));
        }

        public ParameterCarrier<FdtList<DtmResponseMessage>> EndSendMessages(CalleAsyncResultCarrier asyncResult)
        {
            var result = RealObject.EndSendMessages(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }
    }
}
