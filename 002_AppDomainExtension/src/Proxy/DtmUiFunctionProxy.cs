/*
 * Forwards a DTM UI function that lives in another application domain and serves as the base of
 * the control, modal and non-modal proxies. Besides passing the label and trace level through, it
 * runs the Begin/End asynchronous pattern across the boundary. Begin methods convert callbacks and
 * arguments into carriers, holders and marshallers the other domain can use, then wrap the remote
 * async result in a caller-side carrier. End methods unwrap that carrier before calling the
 * marshaller, so an End call needs the IAsyncResult returned by a Begin call here.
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
    /// Stands for an object's IDtmUiFunction in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DtmUiFunctionProxy : ProxyBase, IDtmUiFunction
    {
        /// <summary>
        /// Subclasses pass derived marshaller types here and cast this property back to them.
        /// </summary>
        internal DtmUiFunctionProxy(IDtmUiFunctionRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IDtmUiFunctionRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            // Swallowing these two exceptions keeps Disconnect quiet when the other domain is
            // already unloaded; subclasses reach this through base.Disconnect.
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

        public string DtmSystemGuiLabel
        {
            get
            {
                // Both get and set are remote calls; nothing is cached on this side.
                return WrappedMarshaller.DtmSystemGuiLabel;
            }
            set
            {
                WrappedMarshaller.DtmSystemGuiLabel = value;
            }
        }

        public TraceEventType TraceLevel
        {
            get
            {
                return WrappedMarshaller.TraceLevel;
            }
            set
            {
                WrappedMarshaller.TraceLevel = value;
            }
        }

        public IAsyncResult BeginInit(string dtmRootPath, int functionId, string initData, TypeInfo dtmTypeInfo, IDtmUiMessaging dtmUiMessaging, UserInfo userInfo, IFrame frame, CloseMeRequestHandler closeMeRequestCallback, Guid invokeId, bool showIdentificationArea, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A missing callback becomes an empty delegate, so the holder always has one to call
            // when the remote operation completes.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Null references stay null. Otherwise type and user info travel as carriers, the
            // messaging and frame objects as marshallers so the other domain can call back here,
            // and the close request and progress callbacks as caller holders, with the progress
            // holder also carrying asyncState.
            var calleeAsyncResult = WrappedMarshaller.BeginInit(dtmRootPath, functionId, initData, ParameterCarrierFactory.Create(dtmTypeInfo), dtmUiMessaging == null ? null : new DtmUiMessagingMarshaller(dtmUiMessaging), ParameterCarrierFactory.Create(userInfo), frame == null ? null : new FrameMarshaller(frame), closeMeRequestCallback == null ? null : new CallerCloseMeRequestCallbackHolder(closeMeRequestCallback), invokeId, showIdentificationArea, progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // The holder is created before the remote call because it is one of its arguments, but
            // the caller-side result can only be built from what that call returns, so the two are
            // linked afterwards.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndInit(IAsyncResult asyncResult)
        {
            // The cast requires a CallerAsyncResultCarrier as returned by the Begin methods here;
            // any other IAsyncResult throws InvalidCastException, and null throws
            // NullReferenceException.
            WrappedMarshaller.EndInit(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginClose(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Same pattern as BeginInit, with only the progress callback to convert.
            var calleeAsyncResult = WrappedMarshaller.BeginClose(progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public FunctionResult EndClose(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndClose(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            // The result comes back as a carrier; Get unwraps the FunctionResult, and a null
            // carrier yields null.
            return result == null ? null : result.Get();
        }

        public void Dispose()
        {
            // Forwarded without exception handling.
            WrappedMarshaller.Dispose();
        }
    }
}
