// Stand-in for the FDT 2 common components: answer to one read or write request.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.DataAccess
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ResponseInfo : FdtDatatype<ResponseInfo>
    {
        [DataMember]
        public string Id { get; set; }

        [DataMember]
        public string Value { get; set; }
    }
}
