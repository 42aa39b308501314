/*
 * Callback signature that delivers a DTM id and the read's ResponseInfo list result.
 */
using Fdt;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmRuntime.Fdt2
{
    public delegate void ReadDtmDeviceDataFdt2FinishedHandler(string dtmId, AsyncOperationResult<FdtList<ResponseInfo>> result);
}
