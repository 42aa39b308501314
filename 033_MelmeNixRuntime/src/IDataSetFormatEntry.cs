using System;
using Fdt;
using Fdt.Dtm;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Detailed information about a data set format of a device type, corresponding to an element
    /// xml:FDTDataSetFormatInfo, is encapsuled in IDataSetFormatEntry. Even FDT2 Device types must
    /// support the data set format version 1.0! 
    /// </summary>
    public interface IDataSetFormatEntry
    {
        /// <summary>
        /// Gets the identification of the data set format as GUID.
        /// </summary>
        /// <value>The identification.</value>
        Guid Id { get; }

        /// <summary>
        /// Gets the device types using this data set format. This relation is updated in 
        /// DeviceTypeInfoEntry.CurrentDataSetFormatInfo automatically.
        /// </summary>
        /// <remarks>The device types can be obtained using convenience method 
        /// <see cref="IDTMCatalog.DeviceTypeUsingDataSetFormatQuery"/></remarks>
        IDeviceTypeInfoEntry[] DeviceTypesUsingFormat { get; }

        /// <summary>
        /// Gets the description information for this supported data set format.
        /// </summary>
        /// <value>The description.</value>
        string Description { get; }

    }
}
