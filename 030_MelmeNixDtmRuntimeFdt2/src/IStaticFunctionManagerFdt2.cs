using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Creates and keeps the static function proxies of FDT 2 device types.
    /// </summary>
    public interface IStaticFunctionManagerFdt2
    {
    }
}
