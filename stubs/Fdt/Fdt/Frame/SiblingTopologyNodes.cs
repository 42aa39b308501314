// Stand-in for the FDT 2 common components: the siblings of a DTM in the topology.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SiblingTopologyNodes : FdtDatatype<SiblingTopologyNodes>
    {
    }
}
