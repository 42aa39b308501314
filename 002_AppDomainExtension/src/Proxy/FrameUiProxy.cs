/*
 * Forwards frame user-interface requests from this domain to an IFrameUiRemoteable marshaller in
 * another domain: message boxes, a progress display, and opening or closing DTM user interfaces.
 * Plain arguments and results pass straight through. Callbacks are wrapped in caller-side holder
 * objects and Fdt values in parameter carriers before they cross. The asynchronous Begin/End pairs
 * share one scheme: Begin returns a caller-side carrier that wraps the marshaller's own async
 * result together with the caller's state, and the matching End unwraps that carrier to hand the
 * marshaller back its own result.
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
    /// Stands for an object's IFrameUi in another application domain and calls it through its marshaller.
    /// </summary>
    internal class FrameUiProxy : ProxyBase, IFrameUi
    {
        internal FrameUiProxy(IFrameUiRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IFrameUiRemoteable WrappedMarshaller { get; private set; }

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

        /// <summary>
        /// All five ShowMessageBox overloads pass their arguments and the marshaller's result
        /// through unchanged.
        /// </summary>
        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText)
        {
            return WrappedMarshaller.ShowMessageBox(messageBoxText);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption)
        {
            return WrappedMarshaller.ShowMessageBox(messageBoxText, caption);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button)
        {
            return WrappedMarshaller.ShowMessageBox(messageBoxText, caption, button);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon)
        {
            return WrappedMarshaller.ShowMessageBox(messageBoxText, caption, button, icon);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon, System.Windows.MessageBoxResult defaultResult)
        {
            return WrappedMarshaller.ShowMessageBox(messageBoxText, caption, button, icon, defaultResult);
        }

        public IProgressUi ShowProgress(string message, CancelEventHandler cancelCallback)
        {
            // A null cancel callback stays null; otherwise it is wrapped in a
            // CallerCancelEventHandlerHolder before being passed to the marshaller. The returned
            // progress UI is wrapped in a ProgressUiProxy, or is null if the marshaller returns
            // null.
            var result = WrappedMarshaller.ShowProgress(message, cancelCallback == null ? null : new CallerCancelEventHandlerHolder(cancelCallback));
            return result == null ? null : new ProgressUiProxy(result);
        }

        public IAsyncResult BeginOpenDtmUi(UiFunction function, AsyncCallback callback, object asyncState)
        {
            // A null callback is replaced by an empty delegate, so the holder never receives a
            // null delegate and callers may pass null.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginOpenDtmUi(ParameterCarrierFactory.Create(function), callbackHolder);
            // For example, BeginOpenDtmUi(f, null, "s") sends an empty-delegate holder and returns
            // a carrier built from the marshaller's async result and the state "s".
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // The holder is given the carrier only after the marshaller's Begin call returns,
            // because the carrier needs the callee's async result; this is the same object
            // returned to the caller.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndOpenDtmUi(IAsyncResult asyncResult)
        {
            // The cast requires a CallerAsyncResultCarrier, such as the one BeginOpenDtmUi
            // returns. Any other IAsyncResult type throws InvalidCastException, and a null
            // argument throws NullReferenceException when the callee result is fetched.
            WrappedMarshaller.EndOpenDtmUi(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginCloseDtmUi(InvokeId invokeId, AsyncCallback callback, object asyncState)
        {
            // Same Begin scheme as BeginOpenDtmUi, with the invoke id wrapped in a parameter
            // carrier.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginCloseDtmUi(ParameterCarrierFactory.Create(invokeId), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndCloseDtmUi(IAsyncResult asyncResult)
        {
            WrappedMarshaller.EndCloseDtmUi(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginOpenDtmUiModal(UiFunction function, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginOpenDtmUiModal(ParameterCarrierFactory.Create(function), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public FunctionResult EndOpenDtmUiModal(IAsyncResult asyncResult)
        {
            // The function result comes back in a parameter carrier; a null carrier gives a null
            // result, and otherwise Get unwraps it.
            var result = WrappedMarshaller.EndOpenDtmUiModal(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            return result == null ? null : result.Get();
        }
    }
}
