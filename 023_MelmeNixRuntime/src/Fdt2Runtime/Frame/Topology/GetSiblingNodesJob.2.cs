using System;
using System.Linq;
using MelmeNix.Runtime.ComponentImplementation.IO;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Communication;
using Fdt;
using Fdt.Frame;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents the job that operates on the FDT topology.
    /// </summary>
    internal class GetSiblingNodesJob : GetXxxNodesJob
    {
        #region Fields

        private readonly Guid _callerSystemTag;
        private SiblingFilter _siblingFilter;

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="GetSiblingNodesJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="callerSystemTag">The SystemTag of the instance that requests sibling nodes.</param>
        /// <param name="siblingFilter">The SiblingFilter.</param>
        public GetSiblingNodesJob(BaseAspects baseAspects, Guid callerSystemTag, SiblingFilter siblingFilter)
            : base(baseAspects)
        {
            _callerSystemTag = callerSystemTag;
            _siblingFilter = siblingFilter;
        }

        #endregion

        #region GetNodesWorkerJob Implementation

        /// <summary>
        /// <see cref="SynchronousCallbackJob.ExecuteImpl"/>
        /// </summary>
        protected override object ExecuteImpl()
        {
            var returnValue = new SiblingTopologyNodes();

            IDTMList dtmList = FrameProject.DTMs;

            var parentSystemTag = GuidConverter.GuidToString(_callerSystemTag);

            // Despite its name, this variable holds the caller's own node. An unknown caller tag
            // throws here.
            ITopologyNode parentNode = FrameProject.Topology.AllNodes[parentSystemTag];
            IDTMTopologyNode dtmParentNode = parentNode as IDTMTopologyNode;

            // The result depends on whether the caller has parents. If it does, the other nodes that
            // share a parent with the caller are returned. If it does not, the grandchildren reached
            // through the caller's DTM children are returned.
            if (parentNode.ParentNodes.Any())
            {
                ITopologyNodeCollection allNodes = FrameProject.Topology.AllNodes;
                foreach (ITopologyNode node in allNodes)
                {
                    IDTMTopologyNode dtmSharedParent = node == parentNode ? null
                        : node.ParentNodes.FirstOrDefault(
                            p => p is IDTMTopologyNode && parentNode.ParentNodes.Contains(p)) as IDTMTopologyNode;
                    if (dtmSharedParent != null && IsSelected(dtmSharedParent.ChildNodes, node, parentNode))
                    {
                        IDTMTopologyNode dtmNode = node as IDTMTopologyNode;
                        if (dtmNode != null)
                        {
                            // The channel id is the shared parent's channel that this node is
                            // attached to.
                            string commChannelId = dtmNode.GetCommChannelID(dtmSharedParent.NodeID);

                            ChannelReference reference = new ChannelReference(
                                GuidConverter.StringToGuid(dtmSharedParent.NodeID), commChannelId);

                            IDTMListItem dtmItem = dtmList[dtmNode.NodeID];

                            TopologyNode sibling = GetTopologyNode(dtmItem, reference);
                            if (sibling != null)
                            {
                                returnValue.SiblingTopologyNodesList.Add(sibling);
                            }
                        }
                    }
                }
            }
            else
            {
                ITopologyNodeCollection parentChildren = parentNode.ChildNodes;
                if (parentChildren?.Any() == true)
                {
                    foreach (ITopologyNode child in parentChildren)
                    {
                        if (child is IDTMTopologyNode)
                        {
                            IDTMTopologyNode dtmChild = (IDTMTopologyNode)child;
                            ITopologyNodeCollection childChildren = dtmChild.ChildNodes;
                            if (childChildren != null)
                            {
                                foreach (ITopologyNode node in childChildren)
                                {
                                    if (node is IDTMTopologyNode && IsSelected(childChildren, node, parentNode))
                                    {
                                        IDTMTopologyNode dtmNode = (IDTMTopologyNode)node;
                                        // Each grandchild is reported under the channel of the
                                        // intermediate child it hangs on, not under a channel of
                                        // the caller.
                                        string commChannelId = dtmChild.GetCommChannelID(dtmNode.NodeID);

                                        ChannelReference reference =
                                            new ChannelReference(GuidConverter.StringToGuid(dtmChild.NodeID), commChannelId);
                                        IDTMListItem dtmItem = dtmList[dtmNode.NodeID];

                                        TopologyNode sibling = GetTopologyNode(dtmItem, reference);
                                        if (sibling != null)
                                        {
                                            returnValue.SiblingTopologyNodesList.Add(sibling);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Only the siblings that the filter given to the constructor selects are returned.
            return new SiblingTopologyNodes(returnValue.SiblingTopologyNodesList.GetValidList());
        }

        /// <summary>
        /// Predecessors are the nodes before the caller in the list (all of them when the caller is not in it),
        /// successors the nodes after it; any other filter selects every node.
        /// </summary>
        private bool IsSelected(ITopologyNodeCollection nodes, ITopologyNode node, ITopologyNode caller)
        {
            switch (_siblingFilter)
            {
                case SiblingFilter.Predecessors:
                case SiblingFilter.SiblingsNotInUse:
                    return nodes.TakeWhile(n => n != caller).Contains(node);

                case SiblingFilter.Successors:
                case SiblingFilter.SiblingsAfterCurrentNode:
                    return nodes.SkipWhile(n => n != caller).Contains(node);

                default:
                    return true;
            }
        }

        /// <summary>
        /// <see cref="SynchronousCallbackJob.Cleanup"/>
        /// </summary>
        protected override void Cleanup()
        {
            base.Cleanup();

            _siblingFilter = null;
        }

        #endregion
    }
}
