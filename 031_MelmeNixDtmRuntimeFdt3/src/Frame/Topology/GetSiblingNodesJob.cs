/*
 * For each parent of the DTM's node, the channel the node uses on that parent is rebuilt. That
 * channel's children are taken in their stored order, and Select filters them by their position
 * relative to the node itself. A sibling therefore appears once for each parent channel it shares
 * with the node. Kept siblings become TopologyNodes carrying that channel, and those mapped to
 * null are dropped. An unknown node, or one without parents, gives an empty list.
 */
using System;
using System.Collections.Generic;
using Fdt;
using Fdt.Communication;
using Fdt.Frame;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    /// The FDT 3 DTMs on the same parent channels as a DTM, chosen by the filter (all others, those before it, those
    /// after it). (As the FDT 2 runtime's GetSiblingNodesJob.)
    /// </summary>
    internal class GetSiblingNodesJob : GetXxxNodesJob
    {
        /// <summary>
        /// Stored as the string ID because it is used both to find the node and to compare with
        /// each sibling's NodeID.
        /// </summary>
        private readonly string mDtmId;
        private readonly SiblingFilter mFilter;

        public GetSiblingNodesJob(IBaseAspects baseAspects, Guid dtmSystemTag, SiblingFilter filter)
            : base(baseAspects)
        {
            mDtmId = GuidConverter.GuidToString(dtmSystemTag);
            mFilter = filter;
        }

        protected override object ExecuteImpl()
        {
            var nodes = new FdtList<TopologyNode>();
            IDtmRuntimeTopologyNode node = FrameProject.RuntimeTopology.FindNodeWithPreliminary(mDtmId);
            if (node != null && node.ParentNodes != null)
            {
                foreach (ITopologyNode parent in node.ParentNodes)
                {
                    // The node itself is asked for its channel on this parent, by the parent's
                    // NodeID. The ID is used to fetch the siblings and is also reported in each
                    // sibling's ChannelReference.
                    string channelId = node.GetCommChannelID(parent.NodeID);
                    var channel = new ChannelReference(parent.SystemTag, channelId);
                    foreach (ITopologyNode sibling in Select(parent.GetChildrenInChannel(channelId)))
                    {
                        TopologyNode topologyNode = GetTopologyNode(FrameProject.RuntimeDtmList[sibling.SystemTag], channel);
                        if (topologyNode != null)
                        {
                            nodes.Add(topologyNode);
                        }
                    }
                }
            }

            return new SiblingTopologyNodes { TopologyNodes = nodes.GetValidList() };
        }

        private IEnumerable<ITopologyNode> Select(IEnumerable<ITopologyNode> siblings)
        {
            if (siblings == null)
            {
                yield break;
            }

            // The node's own entry splits the list and is never returned. In A, Self, B, C the
            // predecessors are A, and the successors are B and C. If the node is not in the list,
            // every sibling counts as a predecessor and none as a successor.
            bool afterOwnNode = false;
            foreach (ITopologyNode sibling in siblings)
            {
                bool isOwnNode = string.Equals(sibling.NodeID, mDtmId, StringComparison.OrdinalIgnoreCase);
                if (isOwnNode)
                {
                    afterOwnNode = true;
                    continue;
                }

                // NodeIDs are compared case-insensitively. SiblingsNotInUse is treated like
                // Predecessors, and SiblingsAfterCurrentNode like Successors. Any other filter
                // value returns every sibling except the node itself.
                switch (mFilter)
                {
                    case SiblingFilter.Predecessors:
                    case SiblingFilter.SiblingsNotInUse:
                        if (!afterOwnNode)
                        {
                            yield return sibling;
                        }

                        break;
                    case SiblingFilter.Successors:
                    case SiblingFilter.SiblingsAfterCurrentNode:
                        if (afterOwnNode)
                        {
                            yield return sibling;
                        }

                        break;
                    default:
                        yield return sibling;
                        break;
                }
            }
        }
    }
}
