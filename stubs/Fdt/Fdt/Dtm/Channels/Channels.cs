// Stand-in for the FDT 2 common components: the channels of a DTM as a data type (the runtime names it only in an
// alias).
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Channels
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class Channels : FdtDatatype<Channels>
    {
    }
}
