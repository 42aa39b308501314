/*
 * Forwards the frame's UI services to a proxy. The five ShowMessageBox overloads pass their
 * arguments straight through and return the proxy's MessageBoxResult. ShowProgress is the one
 * member that wraps its result in another lifetime wrapper. Opening and closing DTM UIs, modal or
 * not, use Begin/End pairs, and each End method must receive the IAsyncResult that its Begin
 * method got from the proxy.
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
    /// Hands out an object's IFrameUi in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class FrameUiLifetimeWrapper : LifetimeWrapperBase<FrameUiProxy>, IFrameUi
    {
        internal FrameUiLifetimeWrapper(FrameUiProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Each overload maps one-to-one onto the proxy overload with the same parameters. None of
        /// them fills in defaults here.
        /// </summary>
        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText)
        {
            return Proxy.ShowMessageBox(messageBoxText);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption)
        {
            return Proxy.ShowMessageBox(messageBoxText, caption);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button)
        {
            return Proxy.ShowMessageBox(messageBoxText, caption, button);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon)
        {
            return Proxy.ShowMessageBox(messageBoxText, caption, button, icon);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon, System.Windows.MessageBoxResult defaultResult)
        {
            return Proxy.ShowMessageBox(messageBoxText, caption, button, icon, defaultResult);
        }

        public IProgressUi ShowProgress(string message, CancelEventHandler cancelCallback)
        {
            // The cancel callback goes to the proxy as given.
            var result = Proxy.ShowProgress(message, cancelCallback);
            // Null stays null. A non-null result must be a ProgressUiProxy or the cast throws
            // InvalidCastException, and each call builds a new wrapper.
            return result == null ? null : new ProgressUiLifetimeWrapper((ProgressUiProxy)result);
        }

        public IAsyncResult BeginOpenDtmUi(UiFunction function, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginOpenDtmUi(function, callback, asyncState);
        }

        public void EndOpenDtmUi(IAsyncResult asyncResult)
        {
            Proxy.EndOpenDtmUi(asyncResult);
        }

        /// <summary>
        /// Closing identifies the UI by its InvokeId. EndCloseDtmUi then takes the IAsyncResult
        /// returned here.
        /// </summary>
        public IAsyncResult BeginCloseDtmUi(InvokeId invokeId, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginCloseDtmUi(invokeId, callback, asyncState);
        }

        public void EndCloseDtmUi(IAsyncResult asyncResult)
        {
            Proxy.EndCloseDtmUi(asyncResult);
        }

        public IAsyncResult BeginOpenDtmUiModal(UiFunction function, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginOpenDtmUiModal(function, callback, asyncState);
        }

        public FunctionResult EndOpenDtmUiModal(IAsyncResult asyncResult)
        {
            // Unlike EndOpenDtmUi, the modal end call returns the proxy's FunctionResult.
            return Proxy.EndOpenDtmUiModal(asyncResult);
        }
    }
}
