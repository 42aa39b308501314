/*
 * Forwards hardware scan start and cancel to mc. Only the progress callback is replaced, via
 * CallbackAdapterFactory.zy. The completion callback and state pass unchanged, so the returned
 * IAsyncResult is mc's own and is what CancelHardwareScan expects.
 */
using Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class HardwareInformationAdapter : Fdt.Dtm.IHardwareInformation
    {
        public System.IAsyncResult BeginHardwareScan(System.Guid dtmInstanceId, ProgressCallback progressCallback, System.AsyncCallback callback, object asyncState)
        {
            return mc.BeginHardwareScan(dtmInstanceId, CallbackAdapter.CallbackAdapterFactory.zy(progressCallback), callback, asyncState);
        }

        public void CancelHardwareScan(System.IAsyncResult asyncResult)
        {
            mc.CancelHardwareScan(asyncResult);
        }
    }
}
