namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (RuntimeContainerResources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class RuntimeContainerResources
    {
        internal static string DeviceTypeNotInstalled => nameof(DeviceTypeNotInstalled);
    }
}
