/*
 * Exposes IStaticFunction by forwarding initialisation, function execution and release to the
 * proxy held by LifetimeWrapperBase. Init is synchronous, while Execute and Release each run as a
 * Begin call whose IAsyncResult later goes to the matching End, with Cancel available only for
 * Execute. The wrapper enforces no call order and keeps no state, so any sequence rule is the
 * proxy's.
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
    /// Hands out an object's IStaticFunction in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class StaticFunctionLifetimeWrapper : LifetimeWrapperBase<StaticFunctionProxy>, IStaticFunction
    {
        internal StaticFunctionLifetimeWrapper(StaticFunctionProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// All four arguments, including the trace object and its level, go to the proxy unchanged;
        /// nothing is stored here.
        /// </summary>
        public void Init(Guid staticFunctionTag, string dtmRootPath, ITrace trace, TraceEventType traceLevel)
        {
            Proxy.Init(staticFunctionTag, dtmRootPath, trace, traceLevel);
        }

        /// <summary>
        /// The function id and argument list pass through unchanged; the returned IAsyncResult is
        /// the token for CancelExecute and EndExecute.
        /// </summary>
        public IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> functionArguments, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginExecute(functionId, functionArguments, progress, callback, asyncState);
        }

        public void CancelExecute(IAsyncResult asyncResult)
        {
            Proxy.CancelExecute(asyncResult);
        }

        public FunctionResult EndExecute(IAsyncResult asyncResult)
        {
            // Returns the proxy's FunctionResult as is; exceptions are not caught here.
            return Proxy.EndExecute(asyncResult);
        }

        /// <summary>
        /// Release has no Cancel member in this wrapper; once started it can only be finished with
        /// EndRelease.
        /// </summary>
        public IAsyncResult BeginRelease(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginRelease(progressCallback, callback, asyncState);
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            Proxy.EndRelease(asyncResult);
        }
    }
}
