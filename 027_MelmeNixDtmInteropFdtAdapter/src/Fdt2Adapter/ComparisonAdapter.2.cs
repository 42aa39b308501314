/*
 * Forwards comparison calls to an external comparison object. Cancellations pass the async result
 * straight through. Starting a device data compare converts the progress callback before handing
 * it on.
 */
using System;
using Fdt;
using Fdt.Dtm;
using MelmeNix.DtmInterop.AdapterLib;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ComparisonAdapter : IComparison
    {
        public void CancelInstanceDataCompare(IAsyncResult subscribeAsynch)
        {
            _externalComparison.CancelInstanceDataCompare(subscribeAsynch);
        }

        public IAsyncResult BeginDeviceDataCompare(ProgressCallback progressCallback, AsyncCallback asyncCallback, object asyncState)
        {
            // The progress callback is converted through CallbackAdapterFactory so that the
            // external API receives its own delegate type. The async callback and state pass
            // through unchanged, so the caller's completion handling stays the same.
            return _externalComparison.BeginDeviceDataCompare(CallbackAdapterFactory.CreateProgressCallbackDelegate(progressCallback), asyncCallback, asyncState);
        }

        public void CancelDeviceDataCompare(IAsyncResult deviceDataCompareAsynch)
        {
            _externalComparison.CancelDeviceDataCompare(deviceDataCompareAsynch);
        }

    }
}
