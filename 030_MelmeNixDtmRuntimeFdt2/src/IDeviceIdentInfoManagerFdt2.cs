using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// The device identifications of the FDT 2 device types in the catalog; updates are staged and then confirmed or discarded.
    /// </summary>
    public interface IDeviceIdentInfoManagerFdt2
    {
    }
}
