using System;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Loads the assembly of an installed FDT 2 protocol and lists the protocol specific types it declares.
    /// </summary>
    public interface IProtocolManifestReaderFdt2
    {
    }
}
