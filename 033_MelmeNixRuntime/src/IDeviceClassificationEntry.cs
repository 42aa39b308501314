namespace MelmeNix.Runtime
{
    /// <summary>
    /// Classification information about device types.
    /// </summary>
    public interface IDeviceClassificationEntry
    {
        /// <summary>
        /// Classification.
        /// </summary>
        string Classification { get; }

        /// <summary>
        /// Domain of the classification corresponding to XML element 
        /// xml:DeviceClassificationClassificationDomainValue
        /// </summary>
        string Domain { get; }

        /// <summary>
        /// Device types that fit to this classification.
        /// </summary>
        /// <remarks>
        /// The device types can be obtained using convenience method <see cref="IDTMCatalog.DeviceClassificationQuery"/>
        /// </remarks>
        /// <value>The device types.</value>
        IDeviceTypeInfoEntry[] DeviceTypes { get; }
    }
}
