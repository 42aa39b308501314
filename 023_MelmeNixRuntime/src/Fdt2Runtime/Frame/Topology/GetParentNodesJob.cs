/*
 * Looks up the topology node for a DTM system tag and builds a ParentTopologyNodes result from the
 * nodes of all its parents. The first parent that yields a node becomes the primary parent. It
 * returns null when the node isn't in the topology or has no parents. Building each node is left
 * to GetTopologyNode of the base job.
 */
using System;
using System.Linq;

using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    internal class GetParentNodesJob : GetXxxNodesJob
    {
        private readonly Guid _dtmSystemTag;

        public GetParentNodesJob(BaseAspects baseAspects, Guid dtmSystemTag) : base (baseAspects)
        {
            _dtmSystemTag = dtmSystemTag;
        }

        protected override object ExecuteImpl()
        {
            ParentTopologyNodes result = null;

            string searchedNodeId = ComponentImplementation.Utilities.GuidConverter.GuidToString(_dtmSystemTag);
            // The tag is converted to the string node ID form used by the topology and the DTM
            // list. The search goes through the concrete DtmTopology's FindNodeInternal, so a
            // topology of another type makes the cast throw.
            ITopologyNode searchedNode = ((ComponentImplementation.Project.DtmTopology)FrameProject.Topology).FindNodeInternal(searchedNodeId);

            if (searchedNode != null)
            {
                ITopologyNodeCollection parents = searchedNode.ParentNodes;

                if (parents != null && parents.Count() > 0)
                {
                    result = new ParentTopologyNodes();
                    var nodes = new FdtList<TopologyNode>();

                    foreach (ITopologyNode parent in parents)
                    {
                        IDTMListItem dtmListItem = FrameProject.DTMs[parent.NodeID];

                        Guid parentNodeID = ComponentImplementation.Utilities.GuidConverter.StringToGuid(dtmListItem.DTMID);
                        TopologyNode node = GetTopologyNode(dtmListItem, null);
                        
                        if (node != null)
                        {
                            nodes.Add(node);
                            // Example: with parents P1 and P2 where GetTopologyNode returns null
                            // for P1, P1 is skipped and P2's tag becomes PrimaryParent. If no
                            // parent yields a node, PrimaryParent stays Guid.Empty and the list is
                            // empty.
                            if (result.PrimaryParent == Guid.Empty)
                            {
                                result.PrimaryParent = parentNodeID;
                            }
                        }
                    }

                    result.TopologyNodes = ComponentImplementation.Utilities.FdtDatatypeHelper.GetValidList(nodes);
                }
            }
           return result;
        }
    }
}
