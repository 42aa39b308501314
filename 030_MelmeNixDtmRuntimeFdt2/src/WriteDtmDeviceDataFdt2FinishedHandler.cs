/*
 * Callback for a finished device data write of one DTM.
 */
using Fdt;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmRuntime.Fdt2
{
    public delegate void WriteDtmDeviceDataFdt2FinishedHandler(string dtmId, AsyncOperationResult<FdtList<ResponseInfo>> result);
}
