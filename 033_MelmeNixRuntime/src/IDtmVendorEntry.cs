namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents information about a DTM vendor.
    /// </summary>
    public interface IDtmVendorEntry
    {
        /// <summary>
        /// Gets the name of the vendor.
        /// </summary>
        string Name { get; }

        /// <summary>
        /// Gets the DTMs provided by this vendor.
        /// </summary>
        IDtmInfoEntry[] DtmInfos { get; }
    }
}
