/*
 * Short namespace prefixes for DTM descriptions of four FDT generations; the constants hold only
 * prefixes, not namespace URIs.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Prefixes of the DTM description namespaces.</summary>
    internal static class FdtTags
    {
        internal const string NamespaceFdt1 = "fdt1";
        internal const string NamespaceFdt2 = "fdt2";
        internal const string NamespaceFdt13 = "fdt13";
        internal const string NamespaceFdt3 = "fdt3";
    }
}
