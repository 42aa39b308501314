using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents information about a protocol.
    /// </summary>
    public interface IProtocolEntry
    {
        /// <summary>
        /// Name and GUID of the protocol, with the device types that support or require it.
        /// </summary>
        string Name { get; }
        Guid ProtocolId { get; }
        IDeviceTypeInfoEntry[] DevicesSupportingProtocol { get; }
        IDeviceTypeInfoEntry[] DevicesRequiringProtocol { get; }
    }
}
