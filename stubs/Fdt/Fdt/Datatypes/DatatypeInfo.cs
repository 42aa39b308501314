// Stand-in for the FDT 2 common components: the data type of a DTM data item.
using System;
using System.Runtime.Serialization;

namespace Fdt.Datatypes
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DatatypeInfo : FdtDatatype<DatatypeInfo>
    {
        public DatatypeInfo(Datatype datatype)
        {
            Datatype = datatype;
        }

        [DataMember]
        public Datatype Datatype { get; set; }
    }
}
