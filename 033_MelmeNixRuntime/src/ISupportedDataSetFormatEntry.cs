using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A data set format supported by a device type.
    /// </summary>
    public interface ISupportedDataSetFormatEntry
    {
        /// <summary>
        /// Links a supported data set format to its device type together with its support level.
        /// </summary>
        Guid ID { get; }
        IDeviceTypeInfoEntry DeviceTypeSupportingFormat { get; }
        string SupportLevel { get; }
        string Description { get; }
    }
}
