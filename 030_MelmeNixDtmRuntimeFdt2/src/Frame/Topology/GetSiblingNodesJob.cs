/*
 * Synchronous job that lists sibling DTMs of one node, selected by a SiblingFilter. For every
 * parent of the node it takes the children sharing the node's communication channel under that
 * parent and applies the filter to them in collection order. It collects (sibling, parent id)
 * pairs first and then turns each pair into a TopologyNode whose channel reference points to that
 * parent and the sibling's channel on it. Siblings without FDT 2 type info are dropped.
 */
using System;
using System.Collections.Generic;
using Fdt;
using Fdt.Communication;
using Fdt.Frame;
using JetBrains.Annotations;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class GetSiblingNodesJob : GetXxxNodesJob
    {
        /// <summary>
        /// Stored as a string because sibling node ids are compared against it as strings.
        /// </summary>
        private readonly string dtmSystemTag;
        private readonly SiblingFilter filter;

        public GetSiblingNodesJob(IBaseAspects aspects, Guid dtmTag, SiblingFilter filter) 
            : base(aspects)
        {
            this.dtmSystemTag = GuidConverter.GuidToString(dtmTag);
            this.filter = filter;
        }

        protected override object ExecuteImpl()
        {
            List<KeyValuePair<ITopologyNode, string>> siblingNodes = GetSiblingNodes();
            FdtList<TopologyNode> nodes = InitTopologyNodes(siblingNodes);

            return new SiblingTopologyNodes
                   {
                       TopologyNodes = nodes.GetValidList()
                   };
        }

        /// <summary>
        /// A node with several parents is searched under each of them; a sibling reached through
        /// two parents appears once per parent, since no duplicates are removed.
        /// </summary>
        private List<KeyValuePair<ITopologyNode, string>> GetSiblingNodes()
        {
            IDtmRuntimeTopologyNode node = FrameProject.RuntimeTopology.FindNodeWithPreliminary(dtmSystemTag);

            ITopologyNodeCollection parents = node.ParentNodes;

            List<KeyValuePair<ITopologyNode, string>> siblingNodes = new List<KeyValuePair<ITopologyNode, string>>();

            foreach (ITopologyNode parent in parents)
            {
                GetSiblings(node, parent, siblingNodes);
            }

            return siblingNodes;
        }

        private void GetSiblings(ITopologyNode node, ITopologyNode parentNode, List<KeyValuePair<ITopologyNode, string>> siblingNodes)
        {
            // Siblings are only the children on the same channel the node uses under this parent,
            // not all children of the parent.
            string commChannelId = node.GetCommChannelID(parentNode.NodeID);

            ITopologyNodeCollection siblings = parentNode.GetChildrenInChannel(commChannelId);

            if (siblings.Count() == 0)
            {
                return;
            }

            // Any filter value other than the three handled cases adds nothing for this parent.
            switch (filter)
            {
                default:
                    return;
                case SiblingFilter.SiblingsInUse:
                    AddSiblingsUsed(parentNode.NodeID, siblings, siblingNodes);
                    break;
                case SiblingFilter.SiblingsNotInUse:
                    AddSiblingsNotUsed(parentNode.NodeID, siblings, siblingNodes);
                    break;
                case SiblingFilter.SiblingsAfterCurrentNode:
                    AddSiblingsAfterNode(parentNode.NodeID, siblings, siblingNodes);
                    break;
            }
        }

        /// <summary>
        /// Adds every sibling in the channel except the node itself. Example: channel order [A, X,
        /// B] with X as the node gives A and B.
        /// </summary>
        private void AddSiblingsUsed(string parentNodeId, ITopologyNodeCollection nodes, List<KeyValuePair<ITopologyNode, string>> siblingNodes)
        {
            foreach (ITopologyNode siblingNode in nodes)
            {
                if (siblingNode.NodeID != dtmSystemTag)
                {
                    siblingNodes.Add(new KeyValuePair<ITopologyNode, string>(siblingNode, parentNodeId));
                }
            }
        }

        /// <summary>
        /// Adds siblings in order until the node itself is met and then stops. Example: channel
        /// order [A, X, B] with X as the node gives only A; if X is absent, all siblings are added.
        /// </summary>
        private void AddSiblingsNotUsed(string parentNodeId, ITopologyNodeCollection nodes, List<KeyValuePair<ITopologyNode, string>> siblingNodes)
        {
            foreach (ITopologyNode siblingNode in nodes)
            {
                if (siblingNode.NodeID == dtmSystemTag)
                {
                    return;
                }

                siblingNodes.Add(new KeyValuePair<ITopologyNode, string>(siblingNode, parentNodeId));
            }
        }

        /// <summary>
        /// Adds only siblings that follow the node. Example: [A, X, B, C] with X as the node gives
        /// B and C; the flag is set after the add check, so X itself is never added.
        /// </summary>
        private void AddSiblingsAfterNode(string parentNodeId, ITopologyNodeCollection nodes, List<KeyValuePair<ITopologyNode, string>> siblingNodes)
        {
            bool takeSiblings = false;

            foreach (ITopologyNode siblingNode in nodes)
            {
                if (takeSiblings)
                {
                    siblingNodes.Add(new KeyValuePair<ITopologyNode, string>(siblingNode, parentNodeId));
                }

                if (siblingNode.NodeID == dtmSystemTag)
                {
                    takeSiblings = true;
                }
            }
        }

        private FdtList<TopologyNode> InitTopologyNodes(List<KeyValuePair<ITopologyNode, string>> siblingNodes)
        {
            FdtList<TopologyNode> nodes = new FdtList<TopologyNode>();

            foreach (KeyValuePair<ITopologyNode, string> siblingNode in siblingNodes)
            {
                IDtmRuntimeListItem siblingInfo = FrameProject.RuntimeDtmList[siblingNode.Key.SystemTag];

                // The stored parent id string is parsed back into a Guid, and the sibling's
                // channel id is read under that same parent.
                TopologyNode tpNode = GetTopologyNode(siblingInfo, 
                                                      new ChannelReference(new Guid(siblingNode.Value), 
                                                                           siblingNode.Key.GetCommChannelID(siblingNode.Value)));

                if (tpNode != null)
                {
                    nodes.Add(tpNode);
                }
            }

            return nodes;
        }
    }
}
