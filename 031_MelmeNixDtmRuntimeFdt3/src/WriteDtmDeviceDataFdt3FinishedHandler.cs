/*
 * Callback given a DTM id and its asynchronous list of response infos.
 */
using Fdt;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmRuntime.Fdt3
{
    public delegate void WriteDtmDeviceDataFdt3FinishedHandler(string dtmId, AsyncOperationResult<FdtList<ResponseInfo>> result);
}
