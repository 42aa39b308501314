using System;
using System.Collections.ObjectModel;
using Fdt;
using Fdt.Deployment;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Finds the setup packages of FDT 3 DTMs and creates their installers.
    /// </summary>
    public interface ISetupManifestReaderFdt3
    {
        IAsyncResult BeginReadSetupManifests(AsyncCallback callback, ProgressCallback progressCallback, object state);

        ReadOnlyCollection<DtmSetupInfoFdt3> EndReadSetupManifests(IAsyncResult asyncResult);

        IDtmInstallerFdt3 CreateInstaller(DtmPackageManifest manifest);
    }
}
