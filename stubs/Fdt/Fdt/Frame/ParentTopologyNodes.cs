// Stand-in for the FDT 2 common components: the parents of a DTM in the topology.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ParentTopologyNodes : FdtDatatype<ParentTopologyNodes>
    {
        /// <summary>The nodes (FDT 2 and FDT 3).</summary>
        [DataMember]
        public FdtList<TopologyNode> TopologyNodes { get; set; }

        /// <summary>The system tag of the parent the DTM is connected through first.</summary>
        [DataMember]
        public Guid PrimaryParent { get; set; }
    }
}
