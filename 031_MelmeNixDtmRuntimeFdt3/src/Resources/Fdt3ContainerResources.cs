namespace MelmeNix.DtmRuntime.Fdt3.Resources
{
    /// <summary>
    /// Resources of the FDT 3 runtime whose texts are not in this repository: each resource returns its own name.
    /// </summary>
    internal static class Fdt3ContainerResources
    {
        internal static string DtmDataSetMustBeFdt3 => nameof(DtmDataSetMustBeFdt3);
    }
}
