/*
 * Passes the base DTM UI function interface through to a proxy. The label and trace level are read
 * and written directly on the proxy. Initialisation and closing follow Begin/End pairs, each half
 * forwarded unchanged, so each End call must receive the IAsyncResult that its Begin call
 * returned. The only state held here is the Disposed event, which Dispose raises before it
 * disposes the proxy.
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
    /// Hands out an object's IDtmUiFunction in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DtmUiFunctionLifetimeWrapper : LifetimeWrapperBase<DtmUiFunctionProxy>, IDtmUiFunction, IDisposable
    {
        internal DtmUiFunctionLifetimeWrapper(DtmUiFunctionProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Raised when the UI function is disposed, before the object in the other domain is.
        /// </summary>
        public event EventHandler Disposed;

        /// <summary>
        /// The getter and setter go straight to the proxy, so no value is cached in the wrapper.
        /// </summary>
        public string DtmSystemGuiLabel
        {
            get
            {
                return Proxy.DtmSystemGuiLabel;
            }
            set
            {
                Proxy.DtmSystemGuiLabel = value;
            }
        }

        public TraceEventType TraceLevel
        {
            get
            {
                return Proxy.TraceLevel;
            }
            set
            {
                Proxy.TraceLevel = value;
            }
        }

        /// <summary>
        /// Every argument, the callbacks included, goes to the proxy as given. The returned
        /// IAsyncResult comes from the proxy and must be handed back to EndInit.
        /// </summary>
        public IAsyncResult BeginInit(string dtmRootPath, int functionId, string initData, TypeInfo dtmTypeInfo, IDtmUiMessaging dtmUiMessaging, UserInfo userInfo, IFrame frame, CloseMeRequestHandler closeMeRequestCallback, Guid invokeId, bool showIdentificationArea, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginInit(dtmRootPath, functionId, initData, dtmTypeInfo, dtmUiMessaging, userInfo, frame, closeMeRequestCallback, invokeId, showIdentificationArea, progress, callback, asyncState);
        }

        public void EndInit(IAsyncResult asyncResult)
        {
            Proxy.EndInit(asyncResult);
        }

        public IAsyncResult BeginClose(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginClose(progress, callback, asyncState);
        }

        /// <summary>
        /// EndClose returns the proxy's FunctionResult unchanged, for the IAsyncResult that
        /// BeginClose returned.
        /// </summary>
        public FunctionResult EndClose(IAsyncResult asyncResult)
        {
            return Proxy.EndClose(asyncResult);
        }

        /// <summary>
        /// Disposed is raised first, so subscribers can act while the proxy is not yet disposed.
        /// There is no flag, so a second call raises the event again and disposes the proxy again.
        /// </summary>
        public void Dispose()
        {
            // The event is copied to a local, so a subscriber removed between the null check and
            // the call cannot cause a NullReferenceException.
            var handler = Disposed;
            if (handler != null)
            {
                handler(this, EventArgs.Empty);
            }

            Proxy.Dispose();
        }
    }
}
