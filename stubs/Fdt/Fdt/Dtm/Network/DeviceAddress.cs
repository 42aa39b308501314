// Stand-in for the FDT 3 common components: the address of a device on a bus.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Network
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceAddress : FdtDatatype<DeviceAddress>
    {
        /// <summary>The id of the address (unique within the device's address info).</summary>
        [DataMember]
        public int Id { get; set; }

        [DataMember]
        public string Address { get; set; }
    }
}
