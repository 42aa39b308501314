// Stand-in for the FDT 2 common components: reference to an identified item of a DTM.
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class IdReference : FdtDatatype<IdReference>
    {
        public IdReference()
        {
        }

        public IdReference(string id)
        {
            Id = id;
        }

        [DataMember]
        public string Id { get; set; }
    }
}
