// Stand-in for the FDT 3 common components: a bitmap a DTM offers for a device type (its id and meaning).
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class FdtBitmapInfo : FdtDatatype<FdtBitmapInfo>
    {
        [DataMember]
        public string Id { get; set; }

        [DataMember]
        public SemanticInfo SemanticInfo { get; set; }
    }
}
