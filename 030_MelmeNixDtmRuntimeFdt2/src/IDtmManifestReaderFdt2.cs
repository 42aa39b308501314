using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Reads the manifest of one installed FDT 2 DTM and, through its info builder, the DTM's catalogue information.
    /// </summary>
    public interface IDtmManifestReaderFdt2 : IDisposable
    {
    }
}
