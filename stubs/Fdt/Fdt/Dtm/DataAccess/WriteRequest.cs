// Stand-in for the FDT 2 common components: request to write one data item.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.DataAccess
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class WriteRequest : FdtDatatype<WriteRequest>
    {
        [DataMember]
        public string Id { get; set; }

        [DataMember]
        public string Value { get; set; }
    }
}
