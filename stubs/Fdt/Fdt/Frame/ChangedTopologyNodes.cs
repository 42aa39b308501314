// Stand-in for the FDT 2 common components: topology nodes changed by cloning a DTM.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ChangedTopologyNodes : FdtDatatype<ChangedTopologyNodes>
    {
        public ChangedTopologyNodes()
        {
        }

        /// <summary>FDT 3: a node before and after (cloning, moving) a DTM.</summary>
        public ChangedTopologyNodes(TopologyNode oldNode, TopologyNode newNode)
        {
            OldNode = oldNode;
            NewNode = newNode;
        }

        [DataMember]
        public TopologyNode OldNode { get; set; }

        [DataMember]
        public TopologyNode NewNode { get; set; }
    }
}
