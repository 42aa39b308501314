// Stand-in for the FDT 2 common components: a bus master in a process image.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.ProcessImage
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class BusMasterInfo : FdtDatatype<BusMasterInfo>
    {
    }
}
