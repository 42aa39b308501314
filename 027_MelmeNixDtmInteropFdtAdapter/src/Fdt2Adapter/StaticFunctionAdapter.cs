/*
 * Presents an IStaticFunction2 as IStaticFunction by holding it in oz and forwarding cancel and
 * release calls to it. Release swaps its progress callback through CallbackAdapterFactory.zy. Init
 * always throws NotSupportedException, so nothing may rely on initializing through this adapter.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class StaticFunctionAdapter : Fdt.Dtm.Functions.IStaticFunction
    {
        /// <summary>
        /// impl is stored without a null check. A null impl is accepted here and fails only when a
        /// forwarding method dereferences oz.
        /// </summary>
        public StaticFunctionAdapter(IStaticFunction2 impl)
        {
            oz = impl;
        }

        public void Init(Guid dtmInstanceId, string role, ITrace trace, TraceEventType minimumTraceLevel)
        {
            throw new NotSupportedException();
        }

        public void CancelExecute(IAsyncResult asyncResult)
        {
            oz.CancelExecute(asyncResult);
        }

        public IAsyncResult BeginRelease(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return oz.BeginRelease(CallbackAdapter.CallbackAdapterFactory.zy(progressCallback), callback, asyncState);
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            oz.EndRelease(asyncResult);
        }
    }
}
