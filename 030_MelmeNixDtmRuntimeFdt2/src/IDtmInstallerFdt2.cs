using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Installs the setup package of an FDT 2 DTM.
    /// </summary>
    public interface IDtmInstallerFdt2
    {
    }
}
