// Stand-in for the FDT 2 common components: a physical layer of a protocol.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Network
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class PhysicalLayer : FdtDatatype<PhysicalLayer>
    {
    }
}
