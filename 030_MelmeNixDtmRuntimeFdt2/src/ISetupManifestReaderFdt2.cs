using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Finds the setup packages of FDT 2 DTMs and creates their installers.
    /// </summary>
    public interface ISetupManifestReaderFdt2
    {
    }
}
