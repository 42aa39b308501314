namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (TopologyResources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class TopologyResources
    {
        internal static string Topology003 => nameof(Topology003);
        internal static string Topology015 => nameof(Topology015);
        internal static string Topology016 => nameof(Topology016);
        internal static string Topology021 => nameof(Topology021);
        internal static string Topology022 => nameof(Topology022);
        internal static string Topology023 => nameof(Topology023);
        internal static string Topology024 => nameof(Topology024);
        internal static string Topology025 => nameof(Topology025);
        internal static string Topology031 => nameof(Topology031);
        internal static string TopologySeperator => nameof(TopologySeperator);
    }
}
