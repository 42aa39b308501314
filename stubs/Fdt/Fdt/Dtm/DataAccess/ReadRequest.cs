// Stand-in for the FDT 2 common components: request to read one data item.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.DataAccess
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ReadRequest : FdtDatatype<ReadRequest>
    {
        [DataMember]
        public string Id { get; set; }
    }
}
