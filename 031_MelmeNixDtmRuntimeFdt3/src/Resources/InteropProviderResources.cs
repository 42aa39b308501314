namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Resources of the FDT 3 runtime whose texts are not in this repository: each resource returns its own name.
    /// </summary>
    internal static class InteropProviderResources
    {
        internal static string DtmInteropFactoryFdt3From3001 => nameof(DtmInteropFactoryFdt3From3001);

        internal static string DtmInteropFactoryFdt3FromFdt2004 => nameof(DtmInteropFactoryFdt3FromFdt2004);

        internal static string DtmInteropFactoryFdt3FromFdt2005 => nameof(DtmInteropFactoryFdt3FromFdt2005);
    }
}
