using System;
using Fdt;
using Fdt.Deployment;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Installs the setup package of an FDT 3 DTM.
    /// </summary>
    public interface IDtmInstallerFdt3
    {
        DtmPackageManifest Manifest { get; set; }

        IAsyncResult BeginInstallation(DtmInstallerOptionsFdt3 options, AsyncCallback callback, ProgressCallback progressCallback, object state);

        void EndInstallation(IAsyncResult asyncResult);
    }
}
