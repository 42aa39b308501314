using System.Collections.Generic;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Options of the installation of an FDT 2 DTM setup package: which parts are installed, the licence key handed to
    /// the installer and the product features to install.
    /// </summary>
    public class DtmInstallerOptionsFdt2
    {
        public bool InstallDtmBl { get; set; }

        public bool InstallDtmUi { get; set; }

        public string LicenseKey { get; set; }

        public IList<ProductFeature> ProductFeatures { get; set; }

        /// <summary>A feature of the product the setup package installs.</summary>
        public class ProductFeature
        {
            public string FeatureName { get; set; }
        }
    }
}
