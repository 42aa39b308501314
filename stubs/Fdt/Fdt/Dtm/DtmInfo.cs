// Stand-in for the FDT 2 common components: description of a DTM (vendor, version, device types).
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmInfo : FdtDatatype<DtmInfo>
    {
    }
}
