// Stand-in for the FDT 3 common components: the address of a child DTM's device that the frame sets through the
// parent's communication channel, with the outcome the channel reports.
using System;
using System.Runtime.Serialization;
using Fdt.Dtm.Network;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceAddressInfo : FdtDatatype<DeviceAddressInfo>
    {
        public DeviceAddressInfo()
        {
        }

        public DeviceAddressInfo(Guid dtmSystemTag)
        {
            DtmSystemTag = dtmSystemTag;
        }

        [DataMember]
        public Guid DtmSystemTag { get; set; }

        [DataMember]
        public Guid ProtocolId { get; set; }

        [DataMember]
        public DeviceAddress Address { get; set; }

        [DataMember]
        public DeviceAddressSettingResult SettingResultInformation { get; set; }

        [DataMember]
        public string ErrorDescription { get; set; }
    }
}
