/*
 * Callback type taking a DTM id and an asynchronous DataInfo result.
 */
using Fdt;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmRuntime.Fdt3
{
    public delegate void ReadDtmDeviceDataListFdt3FinishedHandler(string dtmId, AsyncOperationResult<DataInfo> result);
}
