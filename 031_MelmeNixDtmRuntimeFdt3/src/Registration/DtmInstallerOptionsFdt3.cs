namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Options of the installation of an FDT 3 DTM setup package.
    /// </summary>
    public class DtmInstallerOptionsFdt3
    {
        /// <summary>True when the installer runs without its user interface.</summary>
        public bool Silent { get; set; }
    }
}
