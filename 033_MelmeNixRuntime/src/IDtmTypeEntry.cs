namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents information about a certain type of a DTM, e.g. 
    /// DTMTypeDeviceDTM or DTMTypeBusProtocolDTM.
    /// </summary> 
    public interface IDtmTypeEntry
    {
        /// <summary>
        /// Gets the DTM type of this DTM. 
        /// </summary>
        string Type { get;}

        /// <summary>
        /// Gets the device types that conform to this DTM type.
        /// </summary>
        /// <value>The device types.</value>
        IDeviceTypeInfoEntry[] DeviceTypes { get; }
    }
}
