// Stand-in for the FDT 2 common components: the siblings of a DTM in the topology.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SiblingTopologyNodes : FdtDatatype<SiblingTopologyNodes>
    {
        /// <summary>The nodes (FDT 2 and FDT 3).</summary>
        [DataMember]
        public FdtList<TopologyNode> TopologyNodes { get; set; }
    }
}
