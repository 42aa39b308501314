namespace MelmeNix.DtmRuntime.Fdt3.Resources
{
    /// <summary>
    /// Resources of the FDT 3 runtime whose texts are not in this repository: each resource returns its own name.
    /// </summary>
    internal static class Fdt3Resources
    {
        internal static string CanNotCallInitTwice => nameof(CanNotCallInitTwice);

        internal static string DtmProxyAlreadyHasBeenDisposed => nameof(DtmProxyAlreadyHasBeenDisposed);
    }
}
