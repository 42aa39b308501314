using System;
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Result of a hardware scan of an FDT 3 DTM: the scan infos found, or the reason of the failure.
    /// </summary>
    public interface IScanResultFdt3 : IScanResult
    {
        FdtList<DeviceScanInfo> ScanInfos { get; }

        Exception FailedReason { get; }
    }
}
