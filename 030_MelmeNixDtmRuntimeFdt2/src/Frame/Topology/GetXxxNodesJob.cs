/*
 * Abstract base for the synchronous topology query jobs. It resolves the frame project once in the
 * constructor, exposes it to subclasses, and clears it in Cleanup. It also maps a runtime DTM list
 * entry to an FDT 2 TopologyNode, returning null where no type info exists.
 */
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;
using JetBrains.Annotations;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal abstract class GetXxxNodesJob : SynchronousCallbackJob
    {
        private IDtmRuntimeProject frameProject;

        protected GetXxxNodesJob(IBaseAspects aspects)
            : base(aspects)
        {
            IDtmContainerEnvironmentFdt2 environmentFdt2 = IocContainer.Resolve<IDtmContainerEnvironmentFdt2>();
            FrameProject = environmentFdt2.FrameProject;
        }

        protected IDtmRuntimeProject FrameProject
        {
            get { return frameProject; }
            // Only this class can assign the project; subclasses get read access only.
            private set { frameProject = value; }
        }

        protected override void Cleanup()
        {
            FrameProject = null;
        }

        /// <summary>
        /// Returns null when the interop manager has no FDT 2 type info for the entry's system tag,
        /// and every caller skips such entries. The channel reference may be null, as parent
        /// queries pass it.
        /// </summary>
        protected TopologyNode GetTopologyNode(IDtmRuntimeListItem dtmInfoEntry, ChannelReference channelRef)
        {
            TypeInfo typeInfo = IocContainer.Resolve<IDtmInteropManagerFdt2>().GetFdt2TypeInfo(dtmInfoEntry.SystemTag);

            if (typeInfo == null)
            {
                return null;
            }

            return new TopologyNode(dtmInfoEntry.SystemTag, dtmInfoEntry.TAG, typeInfo, channelRef);
        }
    }
}
