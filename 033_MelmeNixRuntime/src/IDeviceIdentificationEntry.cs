namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents information considered as identification info of a device or gateway.
    /// </summary>
    public interface IDeviceIdentificationEntry
    {
        /// <summary>
        /// FDT XML chunk of this element.
        /// </summary>
        string FdtXml { get; }

        /// <summary>
        /// FDT XML element corresponding to this type info.
        /// </summary>
        string FDTXmlType { get; }

        /// <summary>
        /// Device type this ident type info belongs to.
        /// </summary>
        /// <remarks>The device type info entry can be retrieved using a convenience method on <see cref="IDTMCatalog.DeviceTypeQuery"/> query</remarks>
        IDeviceTypeInfoEntry DeviceTypes { get; }

        /// <summary>
        /// ManufacturerId.
        /// </summary>
        IdentAttribute ManufacturerId { get; }

        /// <summary>
        /// DeviceTypeId.
        /// </summary>
        IdentAttribute DeviceTypeId { get; }

        /// <summary>
        /// BusProtocolId.
        /// </summary>
        IdentAttribute BusProtocol { get; }

        /// <summary>
        /// ProtocolId.
        /// </summary>
        IdentAttribute ProtocolID { get; }
        
        /// <summary>
        /// BusProtocolVersion.
        /// </summary>
        IdentAttribute BusProtocolVersion { get; }

        /// <summary>
        /// ProtocolIdentificationProfile. May be null if not available.
        /// </summary>
        IdentAttribute ProtocolIdentificationProfile { get; }

        /// <summary>
        /// SoftwareRevision.
        /// </summary>
        IdentAttribute SoftwareRevision { get; }

        /// <summary>
        /// HardwareRevision.
        /// </summary>
        IdentAttribute HardwareRevision { get; }

        /// <summary>
        /// Support level description.
        /// </summary>
        IdentAttribute SupportLevel { get; }

        /// <summary>
        /// List of custom idents may be null if not available.
        /// </summary>
        ICustomIdentAttributes CustomIdentAttributes { get; }
    
        /// <summary>
        /// Sub device type of the device entry, it will be used as a suffix for the descriptor. May be null if not available.
        /// </summary>
        string SubDeviceType { get; }

        /// <summary>
        /// Returns true when this identification info entry was described with Fdt1.2 major version.
        /// </summary>
        bool SupportsFdt1Versions { get; }
    }
}
