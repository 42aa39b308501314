/*
 * Provides the shared base for synchronous jobs that build topology nodes. It takes the frame
 * project at construction and releases it in Cleanup. GetTopologyNode pairs a DTM list item with
 * its FDT3 type info and a channel reference, and returns null when no type info exists.
 */
using Fdt;
using Fdt.Communication;
using Fdt.Frame;

using MelmeNix.DtmInterop;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    ///     Wrapper class to calculate topology nodes
    /// </summary>
    internal abstract class GetXxxNodesJob : SynchronousCallbackJob
    {
        private IDtmRuntimeProject _frameProject;

        /// <summary>
        ///     Returns the FrameProject that was actual on the time this job was created.
        /// </summary>
        protected IDtmRuntimeProject FrameProject
        {
            get { return _frameProject; }
        }

        protected GetXxxNodesJob(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            // The project is read once here, so a later change in the environment does not reach a
            // job already created.
            SetFrameProject(IocContainer.Resolve<IDtmContainerEnvironmentFdt3>(true).FrameProject);
        }

        private void SetFrameProject(IDtmRuntimeProject frameProject)
        {
            _frameProject = frameProject;
        }

        protected override void Cleanup()
        {
            // After cleanup, FrameProject returns null.
            SetFrameProject(null);
        }

        protected TopologyNode GetTopologyNode(IDtmRuntimeListItem dtmItem, ChannelReference channelReference)
        {
            var typeInfo = base.IocContainer.Resolve<IDtmInteropManagerFdt3>(true).GetFdt3TypeInfo(dtmItem.SystemTag);
            if (typeInfo == null)
            {
                // Callers must handle null, which marks a DTM without FDT3 type info.
                return null;
            }

            return new TopologyNode(dtmItem.SystemTag, dtmItem.TAG, typeInfo, channelReference);
        }
    }
}
