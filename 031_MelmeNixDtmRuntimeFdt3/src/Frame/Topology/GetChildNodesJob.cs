/*
 * The host node is found from the channel's DTM system tag. Its children are kept when their
 * channel ID towards the host equals the channel's ID, and each kept child is turned into a
 * TopologyNode by GetTopologyNode. Children it maps to null are dropped. An unknown host, or a
 * host without children, gives an empty ChildTopologyNodes rather than null.
 */
using System.Linq;
using Fdt;
using Fdt.Communication;
using Fdt.Frame;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    /// The FDT 3 DTMs on one channel of a node. (As the FDT 2 runtime's GetChildNodesJob.)
    /// </summary>
    internal class GetChildNodesJob : GetXxxNodesJob
    {
        private readonly ChannelReference mChannel;

        public GetChildNodesJob(IBaseAspects baseAspects, ChannelReference channel)
            : base(baseAspects)
        {
            mChannel = channel;
        }

        protected override object ExecuteImpl()
        {
            string hostId = GuidConverter.GuidToString(mChannel.DtmSystemTag);
            IDtmRuntimeTopologyNode host = FrameProject.RuntimeTopology.FindNodeWithPreliminary(hostId);
            var childNodes = new FdtList<TopologyNode>();
            if (host != null && host.ChildNodes != null)
            {
                // Channel IDs are compared with ==, so the match is ordinal and case-sensitive.
                foreach (ITopologyNode child in host.ChildNodes.Where(c => c.GetCommChannelID(hostId) == mChannel.ChannelId))
                {
                    TopologyNode topologyNode = GetTopologyNode(FrameProject.RuntimeDtmList[child.SystemTag], mChannel);
                    if (topologyNode != null)
                    {
                        childNodes.Add(topologyNode);
                    }
                }
            }

            return new ChildTopologyNodes { TopologyNodes = childNodes.GetValidList() };
        }
    }
}
