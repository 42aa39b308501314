/*
 * Settable set of identification attributes of a device, covering protocol, address, manufacturer,
 * type, revisions, tag, serial number and support level, plus custom values. The catalog's device
 * matching query takes it as input, and a scan identification result extends it with bus address
 * data.
 */
namespace MelmeNix.Runtime
{
    /// <summary>
    /// General identification information of a device.
    /// </summary>
    public interface IGeneralDeviceIdentificationInfo
    {
        SimpleIdentAttribute ProtocolID { get; set; }
        SimpleIdentAttribute IdAddress { get; set; }
        SimpleIdentAttribute IdBusProtocoll { get; set; }
        SimpleIdentAttribute IdBusProtocolVersion { get; set; }
        SimpleIdentAttribute IdManufacturer { get; set; }
        SimpleIdentAttribute IdType { get; set; }
        SimpleIdentAttribute IdSoftwareRevision { get; set; }
        SimpleIdentAttribute IdDeviceTag { get; set; }
        SimpleIdentAttribute IdHardwareRevision { get; set; }
        SimpleIdentAttribute IdSerialNumber { get; set; }
        SimpleIdentAttribute IdSupportLevel { get; set; }
        ICustomIdentAttributes IdValues { get; set; }
    }
}
