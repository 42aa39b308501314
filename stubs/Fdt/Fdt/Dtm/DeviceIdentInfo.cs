// Stand-in for the FDT 2 common components: identification data of a device type, matched against scan results.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceIdentInfo : FdtDatatype<DeviceIdentInfo>
    {
        // FDT 3: the identification values of the device type (each a value or regular expressions it must match)

        [DataMember]
        public Guid ProtocolId { get; set; }

        [DataMember]
        public DeviceIdentValue<string> ManufacturerId { get; set; }

        [DataMember]
        public DeviceIdentValue<string> DeviceTypeId { get; set; }

        [DataMember]
        public DeviceIdentValue<string> ProtocolIdentificationProfile { get; set; }

        [DataMember]
        public DeviceIdentValue<string> SoftwareRevision { get; set; }

        [DataMember]
        public DeviceIdentValue<string> HardwareRevision { get; set; }

        /// <summary>How well the DTM supports the device type (0 to 100).</summary>
        [DataMember]
        public int SupportLevel { get; set; }

        [DataMember]
        public FdtList<DeviceIdentValue<string>> ProtocolSpecificProperties { get; set; }

        [DataMember]
        public FdtList<DeviceIdentValue<string>> DeviceSpecificProperties { get; set; }

        /// <summary>
        /// How well this identification matches what a scan found. The protocol-specific identifications override
        /// it; the general one matches nothing.
        /// </summary>
        public virtual DeviceIdentMatchResult Match(DeviceScanInfo scanInfo)
        {
            return new DeviceIdentMatchResult(MatchLevel.NotMatched);
        }
    }
}
