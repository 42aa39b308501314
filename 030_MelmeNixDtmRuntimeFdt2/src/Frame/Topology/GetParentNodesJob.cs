/*
 * Synchronous job that lists the parent topology nodes of one DTM and picks a primary parent. It
 * looks the DTM up by its system tag and maps each parent through the runtime DTM list into a
 * TopologyNode without a channel reference. It returns null, not an empty object, when the node is
 * missing or has no parents.
 */
using System;
using Fdt;
using Fdt.Frame;
using JetBrains.Annotations;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class GetParentNodesJob : GetXxxNodesJob
    {
        private readonly Guid dtmTag;

        public GetParentNodesJob(IBaseAspects aspects, Guid dtmTag) 
            : base(aspects)
        {
            this.dtmTag = dtmTag;
        }

        protected override object ExecuteImpl()
        {
            // Stays null unless the node exists and has at least one parent.
            ParentTopologyNodes nodes = null;
            string dtmSystemTag = GuidConverter.GuidToString(dtmTag);

            IDtmRuntimeTopologyNode node = FrameProject.RuntimeTopology.FindNodeWithPreliminary(dtmSystemTag);
            
            if (node != null)
            {
                ITopologyNodeCollection parents = node.ParentNodes;

                if (parents != null && parents.Count() > 0)
                {
                    nodes = new ParentTopologyNodes();

                    FdtList<TopologyNode> parentNodes = new FdtList<TopologyNode>();

                    foreach (ITopologyNode parent in parents)
                    {
                        IDtmRuntimeListItem parentDtmInfo = FrameProject.RuntimeDtmList[parent.SystemTag];

                        Guid systemTag = GuidConverter.StringToGuid(parentDtmInfo.DTMID);
                        // No channel reference is attached to parent nodes; parents without FDT 2
                        // type info are skipped.
                        TopologyNode tpNode = GetTopologyNode(parentDtmInfo, null);
                        if (tpNode != null)
                        {
                            parentNodes.Add(tpNode);
                            // The primary parent is the first parent that produced a node.
                            // Example: parents P1 (no type info), P2, P3 give the list [P2, P3]
                            // with primary P2.
                            if (nodes.PrimaryParent == Guid.Empty)
                            {
                                nodes.PrimaryParent = systemTag;
                            }
                        }
                    }

                    nodes.TopologyNodes = parentNodes.GetValidList();
                }
            }

            return nodes;
        }
    }
}
