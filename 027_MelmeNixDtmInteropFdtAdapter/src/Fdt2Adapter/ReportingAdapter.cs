/*
 * Runs report generation on ow. BeginGenerateReport passes type and path unchanged and swaps the
 * progress callback through CallbackAdapterFactory.zy. EndGenerateReport returns ow's string
 * result for the same IAsyncResult.
 */
using System;
using Fdt;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ReportingAdapter : Fdt.Dtm.IReporting
    {
        public IAsyncResult BeginGenerateReport(int type, Uri path, ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return ow.BeginGenerateReport(type, path, CallbackAdapter.CallbackAdapterFactory.zy(progressCallback), callback, asyncState);
        }

        public void CancelGenerateReport(IAsyncResult asyncResult)
        {
            ow.CancelGenerateReport(asyncResult);
        }

        public string EndGenerateReport(IAsyncResult asyncResult)
        {
            return (ow.EndGenerateReport(asyncResult));
        }
    }
}
