// Stand-in for the FDT 2 common components: the description of an FDT 2 DTM as an import/export topology carries it
// (the members of the DTM's catalogue description).
using System;
using System.Runtime.Serialization;
using Fdt.Dtm;

namespace Fdt.Frame.ImportExport.Fdt2
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class Fdt2DtmInfo : FdtDatatype<Fdt2DtmInfo>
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
