/*
 * Lets another application domain use an IDtmUiFunction object: properties are forwarded directly,
 * and initialising and closing run as Begin/End asynchronous pairs. Each Begin call wraps the
 * caller's callback holder, starts the real operation, registers its async result to get a
 * carrier, marks the callback ready and returns the carrier. The matching End call maps that
 * carrier back to the real result. Interfaces from the caller's domain, such as UI messaging and
 * the frame, are wrapped in a proxy and then a lifetime wrapper before the real object sees them.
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
    /// Offers an object's IDtmUiFunction across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DtmUiFunctionMarshaller : MarshallerBase<IDtmUiFunction>, IDtmUiFunctionRemoteable
    {
        internal DtmUiFunctionMarshaller(IDtmUiFunction realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// Both getter and setter go straight to the real object; the string crosses the boundary
        /// without a carrier.
        /// </summary>
        public string DtmSystemGuiLabel
        {
            get
            {
                return RealObject.DtmSystemGuiLabel;
            }
            set
            {
                RealObject.DtmSystemGuiLabel = value;
            }
        }

        public TraceEventType TraceLevel
        {
            get
            {
                return RealObject.TraceLevel;
            }
            set
            {
                RealObject.TraceLevel = value;
            }
        }

        /// <summary>
        /// Strings, functionId, invokeId and showIdentificationArea pass through unchanged, and
        /// carriers are unwrapped with Get. Each nullable argument that is null reaches the real
        /// BeginInit as null.
        /// </summary>
        public CalleAsyncResultCarrier BeginInit(string dtmRootPath, int functionId, string initData, ParameterCarrier<TypeInfo> dtmTypeInfo, IDtmUiMessagingRemoteable dtmUiMessaging, ParameterCarrier<UserInfo> userInfo, IFrameRemoteable frame, CallerCloseMeRequestCallbackHolder closeMeRequestCallback, Guid invokeId, bool showIdentificationArea, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginInit(dtmRootPath, functionId, initData, dtmTypeInfo == null ? null : dtmTypeInfo.Get(), dtmUiMessaging == null ? null : new DtmUiMessagingLifetimeWrapper(new DtmUiMessagingProxy(dtmUiMessaging)), userInfo == null ? null : userInfo.Get(), frame == null ? null : new FrameLifetimeWrapper(new FrameProxy(frame)), closeMeRequestCallback == null ? null : new CalleCloseMeRequestCallbackHolder(closeMeRequestCallback).GetCloseCallback(), invokeId, showIdentificationArea, progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // SetReady follows AddAsyncResult here and in BeginClose; keep that order so the
            // carrier is registered before the holder is marked ready.
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndInit(CalleAsyncResultCarrier asyncResult)
        {
            // EndInit has no result to return; it only completes the real operation found through
            // the carrier.
            RealObject.EndInit(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginClose(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginClose(progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public ParameterCarrier<FunctionResult> EndClose(CalleAsyncResultCarrier asyncResult)
        {
            // The close result is wrapped in a carrier for the caller's domain.
            var result = RealObject.EndClose(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }

        /// <summary>
        /// Unlike Dispose in the other marshallers, the real object is disposed only if it
        /// implements IDisposable; otherwise this call does nothing.
        /// </summary>
        public void Dispose()
        {
            var disposable = RealObject as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }
    }
}
