/*
 * Adapts IData onto qk. BeginGetDataInfo swaps its progress callback for the one from
 * CallbackAdapterFactory.Wrap and returns qk's IAsyncResult. The cancel calls for data info, read
 * and write each pass their IAsyncResult to qk's matching cancel.
 */
using System;
using Fdt;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3DataAdapter : Fdt.Dtm.DataAccess.IData
    {
        public IAsyncResult BeginGetDataInfo(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return qk.BeginGetDataInfo(CallbackAdapter.CallbackAdapterFactory.Wrap(progressCallback), callback, asyncState);
        }

        public void CancelGetDataInfo(IAsyncResult asyncResult)
        {
            qk.CancelGetDataInfo(asyncResult);
        }

        public void CancelRead(IAsyncResult asyncResult)
        {
            qk.CancelRead(asyncResult);
        }

        public void CancelWrite(IAsyncResult asyncResult)
        {
            qk.CancelWrite(asyncResult);
        }
    }
}
