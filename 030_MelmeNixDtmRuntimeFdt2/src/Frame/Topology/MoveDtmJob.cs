/*
 * Asynchronous job that moves a DTM node from one host to a channel of another host in the frame
 * project's topology. Guid identifiers are converted to the string tags the topology uses. The
 * target channel id and an optional position tag are passed on, and the job returns no result.
 */
using System;
using Fdt.Communication;
using JetBrains.Annotations;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class MoveDtmJob : AsynchronousDtmJob
    {
        private readonly Guid nodeId;
        private readonly ChannelReference source;
        private readonly ChannelReference target;
        private readonly string positionTag;

        public MoveDtmJob(IBaseAspects aspects, Guid nodeId, ChannelReference sourceHost, ChannelReference targetHost, Guid position)
            : base(aspects)
        {
            this.nodeId = nodeId;
            this.source = sourceHost;
            this.target = targetHost;
            // An empty position Guid becomes an empty string, unlike RepositionChildJob, which
            // passes null for the same case.
            this.positionTag = position == Guid.Empty ? string.Empty : GuidConverter.GuidToString(position);
        }

        protected override void ExecuteImpl()
        {
            ITopology topology = FrameProject.Topology;

            string sourceHostDtmTag = GuidConverter.GuidToString(source.DtmSystemTag);
            string targetHostDtmTag = GuidConverter.GuidToString(target.DtmSystemTag);

            string sourceNodeId = GuidConverter.GuidToString(nodeId);

            // Of the source reference only the host DTM tag is passed; the channel id is taken
            // from the target.
            topology.MoveDTM(sourceNodeId, sourceHostDtmTag, targetHostDtmTag, target.ChannelId, positionTag, true);
        }

        protected override object GetResultImpl()
        {
            return null;
        }
    }
}
