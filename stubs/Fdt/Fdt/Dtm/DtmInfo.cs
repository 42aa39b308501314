// Stand-in for the FDT 2 common components: description of a DTM (vendor, version, device types).
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmInfo : FdtDatatype<DtmInfo>
    {
        [DataMember]
        public Guid Id { get; set; }

        [DataMember]
        public DynamicClassReference DtmRef { get; set; }

        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public string Vendor { get; set; }

        [DataMember]
        public Version Version { get; set; }

        [DataMember]
        public Version FdtVersion { get; set; }
    }
}
