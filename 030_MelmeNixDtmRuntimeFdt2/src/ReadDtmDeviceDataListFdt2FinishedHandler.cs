/*
 * Callback signature that delivers a DTM id and the asynchronous read's DataInfo result.
 */
using Fdt;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmRuntime.Fdt2
{
    public delegate void ReadDtmDeviceDataListFdt2FinishedHandler(string dtmId, AsyncOperationResult<DataInfo> result);
}
