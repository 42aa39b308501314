namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>String formats of the FDT 1.2 runtime.</summary>
    internal static class StringUtil
    {
        /// <summary>Format of a DTM system tag (a GUID in braces).</summary>
        internal const string GuidFormat = "B";
    }
}
