/*
 * Exposes an IFrameUi object to another application domain. The five ShowMessageBox overloads and
 * ShowProgress call the wrapped object directly and return its answer; ShowProgress wraps the
 * cancel handler on the way in and the progress UI on the way out. Opening and closing DTM UIs use
 * begin/end pairs: Begin registers the real async result through AddAsyncResult and returns a
 * carrier, which the matching End resolves with GetAsyncResult.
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
    /// Offers an object's IFrameUi across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class FrameUiMarshaller : MarshallerBase<IFrameUi>, IFrameUiRemoteable
    {
        internal FrameUiMarshaller(IFrameUi realObject)
            : base(realObject)
        {
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText)
        {
            // Each overload forwards its arguments unchanged to the overload of the same shape, so
            // the handling of a missing caption, button set, icon or default result is left to the
            // wrapped object.
            return RealObject.ShowMessageBox(messageBoxText);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption)
        {
            return RealObject.ShowMessageBox(messageBoxText, caption);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button)
        {
            return RealObject.ShowMessageBox(messageBoxText, caption, button);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon)
        {
            return RealObject.ShowMessageBox(messageBoxText, caption, button, icon);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon, System.Windows.MessageBoxResult defaultResult)
        {
            return RealObject.ShowMessageBox(messageBoxText, caption, button, icon, defaultResult);
        }

        public IProgressUiRemoteable ShowProgress(string message, CallerCancelEventHandlerHolder cancelCallback)
        {
            // A null cancel holder means no cancel handler is passed. Otherwise the holder is
            // wrapped in a CalleCancelEventHandlerHolder, and the real object receives the handler
            // that holder produces.
            var result = RealObject.ShowProgress(message, cancelCallback == null ? null : new CalleCancelEventHandlerHolder(cancelCallback).GetCancelEventHandler());
            // A null progress UI comes back as null; otherwise it is wrapped in a new
            // ProgressUiMarshaller.
            return result == null ? null : new ProgressUiMarshaller(result);
        }

        public CalleAsyncResultCarrier BeginOpenDtmUi(ParameterCarrier<UiFunction> function, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // A null function carrier is passed on as a null UiFunction, and the state argument is
            // always null.
            var asyncResult = RealObject.BeginOpenDtmUi(function == null ? null : function.Get(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // SetReady follows AddAsyncResult, as it does in the other Begin methods.
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndOpenDtmUi(CalleAsyncResultCarrier asyncResult)
        {
            // Resolves the carrier from BeginOpenDtmUi and completes the open, returning nothing
            // to the caller.
            RealObject.EndOpenDtmUi(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginCloseDtmUi(ParameterCarrier<InvokeId> invokeId, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // A null invoke id carrier becomes a null InvokeId for the real close call.
            var asyncResult = RealObject.BeginCloseDtmUi(invokeId == null ? null : invokeId.Get(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndCloseDtmUi(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.EndCloseDtmUi(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginOpenDtmUiModal(ParameterCarrier<UiFunction> function, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginOpenDtmUiModal(function == null ? null : function.Get(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public ParameterCarrier<FunctionResult> EndOpenDtmUiModal(CalleAsyncResultCarrier asyncResult)
        {
            // Only the modal variant returns a value: the FunctionResult of the modal UI, wrapped
            // in a carrier.
            var result = RealObject.EndOpenDtmUiModal(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }
    }
}
