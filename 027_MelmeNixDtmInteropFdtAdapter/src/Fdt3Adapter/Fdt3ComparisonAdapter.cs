/*
 * Forwards instance and device data comparison calls to qi. BeginDeviceDataCompare passes its
 * progress callback through CallbackAdapterFactory.Wrap and returns qi's IAsyncResult, which is
 * what CancelDeviceDataCompare passes back to qi.
 */
using System;
using Fdt;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3ComparisonAdapter : Fdt.Dtm.IComparison
    {
        public void CancelInstanceDataCompare(IAsyncResult asyncResult)
        {
            qi.CancelInstanceDataCompare(asyncResult);
        }

        public IAsyncResult BeginDeviceDataCompare(ProgressCallback progressCallback, AsyncCallback callback, Object asyncState)
        {
            return qi.BeginDeviceDataCompare(CallbackAdapter.CallbackAdapterFactory.Wrap(progressCallback), callback, asyncState);
        }

        public void CancelDeviceDataCompare(IAsyncResult asyncResult)
        {
            qi.CancelDeviceDataCompare(asyncResult);
        }
    }
}
