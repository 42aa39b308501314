// Stand-in for the FDT 2 common components: the message types a DTM understands (assembly-qualified type names).
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmMessageTypes : FdtDatatype<DtmMessageTypes>
    {
        [DataMember]
        public FdtList<DtmMessageType> RequestMessageTypes { get; set; } = new FdtList<DtmMessageType>();
    }
}
