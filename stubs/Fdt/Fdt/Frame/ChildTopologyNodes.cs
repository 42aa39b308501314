// Stand-in for the FDT 2 common components: the children of a DTM's channel in the topology.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ChildTopologyNodes : FdtDatatype<ChildTopologyNodes>
    {
        public ChildTopologyNodes()
        {
        }

        public ChildTopologyNodes(FdtList<TopologyNode> topologyNodes)
        {
            TopologyNodes = topologyNodes;
        }

        /// <summary>The nodes (FDT 2 and FDT 3).</summary>
        [DataMember]
        public FdtList<TopologyNode> TopologyNodes { get; set; }
    }
}
