using System;
using MelmeNix.Runtime;
namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Result of a hardware scan of an FDT 2 DTM: the scan infos found, or the reason of the failure.
    /// </summary>
    public interface IScanResultFdt2 : IScanResult
    {
    }
}
