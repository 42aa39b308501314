/*
 * Forwards comparison calls to the wrapped object. Only the progress callback needs conversion.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ComparisonAdapter : Fdt.Dtm.IComparison
    {
        public void CancelInstanceDataCompare(IAsyncResult ar)
        {
            adaptedInterface.CancelInstanceDataCompare(ar);
        }

        /// <summary>
        /// The progress callback is converted through CallbackAdapterFactory before forwarding. The
        /// async callback and state pass through unchanged, so the IAsyncResult returned comes from
        /// the inner object and is the value its Cancel methods accept.
        /// </summary>
        public IAsyncResult BeginDeviceDataCompare(Fdt.ProgressCallback progressCallback, AsyncCallback callback, object state)
        {
            return adaptedInterface.BeginDeviceDataCompare(CallbackAdapter.CallbackAdapterFactory.ConvertTo(progressCallback), callback, state);
        }

        public void CancelDeviceDataCompare(IAsyncResult id)
        {
            adaptedInterface.CancelDeviceDataCompare(id);
        }
    }
}
