/*
 * Forwards data-access calls to the wrapped object. The progress callback given to
 * BeginGetDataInfo is converted, and the async results are passed straight back for the Cancel
 * calls.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DataAdapter : Fdt.Dtm.DataAccess.IData
    {
        public IAsyncResult BeginGetDataInfo(Fdt.ProgressCallback callback, AsyncCallback asyncCallback, object state)
        {
            // CallbackAdapterFactory converts the progress callback to the inner type. The
            // returned IAsyncResult is the inner object's own, and it is what the Cancel methods
            // expect.
            return adaptedInterface.BeginGetDataInfo(CallbackAdapter.CallbackAdapterFactory.ConvertTo(callback), asyncCallback, state);
        }

        public void CancelGetDataInfo(IAsyncResult id)
        {
            adaptedInterface.CancelGetDataInfo(id);
        }

        public void CancelRead(IAsyncResult id)
        {
            adaptedInterface.CancelRead(id);
        }

        public void CancelWrite(IAsyncResult id)
        {
            adaptedInterface.CancelWrite(id);
        }
    }
}
