namespace MelmeNix.DtmRuntime.Fdt1.Properties
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (Properties.Resources). The texts are not part of the sources: each resource returns
    /// its own name.
    /// </summary>
    internal static class Resources
    {
        internal static string DTMContainerBase345 => nameof(DTMContainerBase345);
    }
}
