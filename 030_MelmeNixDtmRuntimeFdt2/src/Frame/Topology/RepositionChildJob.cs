/*
 * Asynchronous job that changes the position of a child node under a host DTM in the frame
 * project's topology. The Guid ids are converted to string tags, and an empty position Guid is
 * passed on as null.
 */
using System;
using JetBrains.Annotations;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class RepositionChildJob : AsynchronousDtmJob
    {
        private readonly Guid configNodeId;
        private readonly Guid dtmId;
        private readonly Guid positionGuid;

        public RepositionChildJob(IBaseAspects aspects, Guid configNodeId, Guid dtmId, Guid positionGuid) 
            : base(aspects)
        {
            this.configNodeId = configNodeId;
            this.dtmId = dtmId;
            this.positionGuid = positionGuid;
        }

        protected override void ExecuteImpl()
        {
            string nodeId = GuidConverter.GuidToString(configNodeId);
            string hostDtmTag = GuidConverter.GuidToString(dtmId);
            // Guid.Empty becomes null, so the topology receives no position tag at all in that
            // case.
            string position = positionGuid == Guid.Empty ? null : GuidConverter.GuidToString(positionGuid);

            FrameProject.Topology.RepositionDTM(nodeId, hostDtmTag, position, true);
        }
    }
}
