// Stand-in for the FDT 2 common components: a communication channel of a DTM (DTM system tag and channel id).
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ChannelReference : FdtDatatype<ChannelReference>
    {
        public ChannelReference()
        {
        }

        public ChannelReference(Guid dtmSystemTag, string channelId)
        {
            DtmSystemTag = dtmSystemTag;
            ChannelId = channelId;
        }

        [DataMember]
        public Guid DtmSystemTag { get; set; }

        [DataMember]
        public string ChannelId { get; set; }
    }
}
