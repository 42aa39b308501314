namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Constants of the FDT 3 runtime.
    /// </summary>
    internal static class Fdt3Constants
    {
        /// <summary>
        /// Format of the catalog's last update tag: a round trip date and time that <c>DateTime.TryParse</c> reads back.
        /// </summary>
        public const string LastUpdateTagFormat = "o";
    }
}
