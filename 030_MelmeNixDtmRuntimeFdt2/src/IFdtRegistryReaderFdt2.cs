using System;
using System.Collections.ObjectModel;
using Fdt.Deployment;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Reads which FDT 2 DTMs and protocols are installed on the system.
    /// </summary>
    public interface IFdtRegistryReaderFdt2
    {
        string[] GetDtmManifestFileNames();

        IDtmManifestReaderFdt2 ReadDtmManifest(string filename);

        DateTime ReadDtmModificationDateTime();

        ReadOnlyCollection<ProtocolManifest> GetProtocolManifests();
    }
}
