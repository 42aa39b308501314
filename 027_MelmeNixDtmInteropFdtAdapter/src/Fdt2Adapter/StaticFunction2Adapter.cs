/*
 * Forwards execute cancellation and release to oy. BeginRelease replaces its progress callback
 * using CallbackAdapterFactory.zy. EndRelease needs the IAsyncResult that BeginRelease returned.
 */
using System;
using Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class StaticFunction2Adapter : Fdt.Dtm.Functions.IStaticFunction2
    {
        public void CancelExecute(IAsyncResult asyncResult)
        {
            oy.CancelExecute(asyncResult);
        }

        public IAsyncResult BeginRelease(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return oy.BeginRelease(CallbackAdapter.CallbackAdapterFactory.zy(progressCallback), callback, asyncState);
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            oy.EndRelease(asyncResult);
        }
    }
}
