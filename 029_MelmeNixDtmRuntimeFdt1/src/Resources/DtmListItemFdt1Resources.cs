namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (DtmListItemFdt1Resources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class DtmListItemFdt1Resources
    {
        internal static string DtmNotFound => nameof(DtmNotFound);
        internal static string ExportTagNullHint => nameof(ExportTagNullHint);
    }
}
