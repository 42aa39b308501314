/*
 * Implements FDT2 scanning without performing a scan. BeginScanRequest completes its async result
 * on a thread-pool thread and never calls progress. CancelScanRequest does nothing, and
 * EndScanRequest waits for completion and returns null.
 */
using System;
using System.Threading;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.Runtime.FdtInterop
{
    class Fdt2InteropScanning: IScanning
    {
        #region IScanning Members

        public IAsyncResult BeginScanRequest(ScanRequest request, ProgressCallback<FdtList<DeviceScanInfo>> progress, AsyncCallback callback, object asyncState)
        {
            AsyncResult ar = new AsyncResult(callback, asyncState);
            ThreadPool.QueueUserWorkItem(
                state =>
                {
                    ar.SetComplete();
                });

            return ar;
        }

        public void CancelScanRequest(IAsyncResult asyncResult)
        {
            //Nothing to do
        }

        public FdtList<DeviceScanInfo> EndScanRequest(IAsyncResult asyncResult)
        {
            AsyncResult ar = asyncResult as AsyncResult;
            if (ar == null)
            {
                // Only AsyncResult instances, such as the one BeginScanRequest returns, are
                // accepted.
                throw new ArgumentException("Invalid async result object", "asyncResult");
            }

            ar.AsyncWaitHandle.WaitOne();
            return null;
        }

        #endregion
    }
}
