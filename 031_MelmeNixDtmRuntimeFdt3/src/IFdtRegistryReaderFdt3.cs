using System;
using System.Collections.ObjectModel;
using Fdt.Deployment;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Reads which FDT 3 DTMs and protocols are installed on the system.
    /// </summary>
    public interface IFdtRegistryReaderFdt3
    {
        string[] GetDtmManifestFileNames();

        IDtmManifestReaderFdt3 ReadDtmManifest(string dtmPath);

        DateTime ReadDtmModificationDateTime();

        ReadOnlyCollection<ProtocolManifest> GetProtocolManifests();
    }
}
