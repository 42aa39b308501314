using Fdt.Deployment;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// A setup package of an FDT 3 DTM that was found, with its package manifest.
    /// </summary>
    public class DtmSetupInfoFdt3
    {
        public DtmSetupInfoFdt3(DtmPackageManifest packageManifest, IDtmInstallerFdt3 installer)
        {
            PackageManifest = packageManifest;
            Installer = installer;
        }

        public DtmPackageManifest PackageManifest { get; }

        public IDtmInstallerFdt3 Installer { get; }
    }
}
