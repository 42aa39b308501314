/*
 * Synchronous job that lists the child topology nodes attached to one channel of a host DTM. It
 * finds the host node by the channel's DTM system tag and keeps only DTM children whose
 * communication channel under that host equals the requested channel id. Each match is turned into
 * a TopologyNode carrying the requested channel reference.
 */
using Fdt;
using Fdt.Communication;
using Fdt.Frame;
using JetBrains.Annotations;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class GetChildNodesJob : GetXxxNodesJob
    {
        private ChannelReference channel;

        public GetChildNodesJob(IBaseAspects aspects, ChannelReference channel)
            : base(aspects)
        {
            this.channel = channel;
        }
        
        protected override object ExecuteImpl()
        {
            string dtmSystemTag = GuidConverter.GuidToString(channel.DtmSystemTag);

            // Node lookup works on string tags, so the channel's Guid tag is converted to a string
            // first.
            ITopologyNodeCollection childs = FrameProject.RuntimeTopology.FindNodeWithPreliminary(dtmSystemTag).ChildNodes;

            FdtList<TopologyNode> childNodes = new FdtList<TopologyNode>();

            if (childs != null && childs.Count() > 0)
            {
                foreach (ITopologyNode node in childs)
                {
                    if (node is IDTMTopologyNode dtmNode)
                    {
                        // Filters by channel: if host H has children A on channel "c1" and B on
                        // "c2", a request for "c1" returns only A.
                        if (dtmNode.GetCommChannelID(dtmSystemTag) == channel.ChannelId)
                        {
                            IDtmRuntimeListItem dtmInfo = FrameProject.RuntimeDtmList[dtmNode.SystemTag];
                            // Children without FDT 2 type info come back as null from
                            // GetTopologyNode and are left out of the result.
                            TopologyNode topologyNode = GetTopologyNode(dtmInfo, this.channel);
                            if (topologyNode != null)
                            {
                                childNodes.Add(topologyNode);
                            }
                        }
                    }
                }
            }

            return new ChildTopologyNodes(childNodes.GetValidList());
        }

        /// <summary>
        /// Base cleanup releases the frame project first; the channel reference is then dropped as
        /// well.
        /// </summary>
        protected override void Cleanup()
        {
            base.Cleanup();
            channel = null;
        }
    }
}
