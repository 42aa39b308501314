namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents information about a device vendor.
    /// </summary>
    public interface IDeviceVendorEntry
    {
        /// <summary>
        /// Gets the name of the vendor.
        /// </summary>
        string Name { get;  }

        /// <summary>
        /// Gets the device types of this vendor.
        /// </summary>
        /// <remarks>The device type can be obtained using convenience method <see cref="IDTMCatalog.DeviceTypeQuery"/></remarks>
        /// <value>The device types.</value>
        IDeviceTypeInfoEntry[] DeviceTypes { get; }
    }
}
