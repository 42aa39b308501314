// Stand-in for the FDT 2 common components: a DTM in the topology as an FDT 2 DTM sees it.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class TopologyNode : FdtDatatype<TopologyNode>
    {
    }
}
