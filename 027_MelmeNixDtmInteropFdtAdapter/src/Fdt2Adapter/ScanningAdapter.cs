/*
 * Scan request cancellation is passed to ox with the IAsyncResult unchanged.
 */
using System;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ScanningAdapter : Fdt.Communication.IScanning
    {
        public void CancelScanRequest(IAsyncResult asyncResult)
        {
            ox.CancelScanRequest(asyncResult);
        }
    }
}
