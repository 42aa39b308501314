// Stand-in for the FDT 2 common components: type information of a block DTM.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class BlockTypeInfo : TypeInfo
    {
    }
}
