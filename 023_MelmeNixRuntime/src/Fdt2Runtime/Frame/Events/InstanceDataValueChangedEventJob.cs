using System;
using System.Globalization;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.Resources;
using Fdt;


namespace MelmeNix.DtmRuntime.Fdt2.Frame.Events
{
    /// <summary>
    /// Represents a job to notify the parent DTMs about instance data value changes of a child.
    /// </summary>
    internal class InstanceDataValueChangedEventJob : AsynchronousCallbackJob
    {
        #region Fields
        private Guid _childSystemTag;
        private FdtList<IdReference> _changedAccessbileData;

        private IFrameProject _frameProject;
        #endregion


        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="InstanceDataValueChangedEventJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="childSystemTag">The system tag of the DTM that has updated its instance data values.</param>
        /// <param name="frameProject">A reference to the FrameProject.</param>
        public InstanceDataValueChangedEventJob(BaseAspects baseAspects, Guid childSystemTag, FdtList<IdReference> changedAccessbileData, IFrameProject frameProject)
            : base(baseAspects, childSystemTag)
        {
            if (frameProject == null)
            {
                throw new ArgumentNullException("frameProject");
            }
            _childSystemTag = childSystemTag;
            _frameProject = frameProject;
            _changedAccessbileData = changedAccessbileData;
        }

        #endregion


        #region AsynchronousJob Implementation

        /// <summary>
        /// <see cref="AsynchronousCallbackJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            try
            {
                // A child that is no longer in the topology, for example because it was removed
                // after the event was queued, is ignored.
                var childNode = GetChildNode(_frameProject, _childSystemTag);
                if (childNode == null)
                {
                    return;
                }

                var parentNodes = childNode.ParentNodes;
                if (parentNodes != null)
                {
                    // Every parent of the child is notified, because a DTM can have more than one
                    // parent in the topology.
                    foreach (var parentNode in parentNodes)
                    {
                        // Parents that are not DtmListItemBase items cannot take the notification
                        // and are skipped.
                        var parentListItem = _frameProject.DTMs[parentNode.NodeID] as DtmListItemBase;
                        if (parentListItem != null)
                        {
                            parentListItem.OnInstanceDataValueChanged(_childSystemTag, _changedAccessbileData);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Catches all exceptions to avoid that the Frame gets canceled
                // Under some circumstances the project might be disposed while this job is in progress.
                if (_frameProject != null)
                {
                    // The project may already be disposed, so logging is attempted only when the
                    // topology and its logging aspect are still reachable. If they are not, the
                    // exception is dropped.
                    DtmTopology topology = _frameProject.Topology as DtmTopology;
                    if (topology != null && topology.EventLoggingAspect != null)
                    {
                        string message = string.Format(
                            CultureInfo.InvariantCulture,
                            CommChannelContainerResources.InstanceDataValueChangedEventJobExceptionWhileForwardingNotificationToParent,
                            e);

                        topology.EventLoggingAspect.LogEvent(
                            LogEventTypeEnum.exception, TracingCategory, message, e);
                    }
                }
            }
        }

        /// <summary>
        /// <see cref="AsynchronousCallbackJob.GetResultImpl"/>
        /// </summary>
        /// <returns>null</returns>
        protected override object GetResultImpl()
        {
            return null;
        }

        /// <summary>
        /// <see cref="SynchronousCallbackJob.CleanupImpl"/>
        /// </summary>
        protected override void CleanupImpl()
        {
            // Only the project reference is released. The child tag and the changed data stay with
            // the job.
            _frameProject = null;
        }

        #endregion
    }
}
