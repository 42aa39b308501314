/*
 * Forwards a change notification from a child DTM to every DTM recorded as its parent in the frame
 * project. Two jobs follow the same path: one for process data info, one for address info. Each
 * job stores the child's system tag, the protocol id, the changed references and the project when
 * it is built. ExecuteImpl finds the child node, walks its parent nodes and calls the matching
 * handler on each parent that is a DtmListItemBase. A failure while forwarding is logged through
 * the topology's event logging aspect, not rethrown, and the job produces no result.
 */
namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Events
{
    #region Using Directives

    using MelmeNix.Runtime.ComponentImplementation.Project;
    using MelmeNix.Runtime.Resources;

    using Fdt;

    using System;
    using System.Globalization;

    #endregion Using Directives

    /// <summary>
    /// Job that passes a child's changed IO signal references to the child's parent DTMs.
    /// </summary>
    internal class ProcessDataInfoChangedEventJob : AsynchronousCallbackJob
    {
        private readonly Guid _childSystemTag;
        private readonly Guid _protocolId;
        private readonly FdtList<IdReference> _changedIOSignalInfos;
        private IFrameProject _frameProject;

        /// <summary>
        /// Only frameProject is checked for null. A null changedIOSignalInfos list is passed on to
        /// the parents unchanged.
        /// </summary>
        public ProcessDataInfoChangedEventJob(
            BaseAspects baseAspects,
            Guid childSystemTag,
            Guid protocolId,
            FdtList<IdReference> changedIOSignalInfos,
            IFrameProject frameProject)
            : base(baseAspects, childSystemTag)
        {
            if (frameProject == null)
            {
                throw new ArgumentNullException("frameProject");
            }

            _childSystemTag = childSystemTag;
            _protocolId = protocolId;
            _frameProject = frameProject;
            _changedIOSignalInfos = changedIOSignalInfos;
        }

        protected override void ExecuteImpl()
        {
            try
            {
                // When the child system tag matches no node in the project, the job ends without
                // notifying anyone.
                var childNode = GetChildNode(_frameProject, _childSystemTag);

                if (childNode == null)
                {
                    return;
                }

                var parentNodes = childNode.ParentNodes;

                // A node without a parent list is skipped. Parents whose DTM entry is not a
                // DtmListItemBase are skipped too, and the loop moves on to the next parent.
                if (parentNodes != null)
                {
                    foreach (var parentNode in parentNodes)
                    {
                        var dtm = _frameProject.DTMs[parentNode.NodeID] as DtmListItemBase;

                        if (dtm != null)
                        {
                            dtm.OnProcessDataInfoChanged(_childSystemTag, _protocolId, _changedIOSignalInfos);
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // An exception from one parent ends the loop, so the parents after it are not
                // notified. It is logged only when the topology is a DtmTopology that has a
                // logging aspect; otherwise it is dropped silently.
                if (_frameProject != null)
                {
                    var dtmTopology = _frameProject.Topology as DtmTopology;

                    if (dtmTopology != null && dtmTopology.EventLoggingAspect != null)
                    {
                        // The exception object itself is the format argument, so its string form
                        // goes into the message.
                        string error = String.Format(
                            CultureInfo.InvariantCulture,
                            CommChannelContainerResources.ProcessDataInfoChangedEventJobExceptionWhileForwardingNotificationToParent,
                            exception);

                        dtmTopology.EventLoggingAspect.LogEvent(
                            LogEventTypeEnum.exception,
                            TracingCategory,
                            error,
                            exception);
                    }
                }
            }
        }

        /// <summary>
        /// This is a notification job, so it has no result to return.
        /// </summary>
        protected override object GetResultImpl()
        {
            return null;
        }

        protected override void CleanupImpl()
        {
            // Only the project reference is cleared here. The guids and the change list stay set.
            _frameProject = null;
        }
    }

    /// <summary>
    /// Same flow as ProcessDataInfoChangedEventJob, but it forwards changed device addresses
    /// through OnAddressInfoChanged and logs with its own resource message.
    /// </summary>
    internal class AddressInfoChangedEventJob : AsynchronousCallbackJob
    {
        private readonly Guid _childSystemTag;
        private readonly Guid _protocolId;
        private readonly FdtList<IdReference> _changedDeviceAddresses;
        private IFrameProject _frameProject;

        public AddressInfoChangedEventJob(
            BaseAspects baseAspects,
            Guid childSystemTag,
            Guid protocolId,
            FdtList<IdReference> changedDeviceAddresses,
            IFrameProject frameProject)
            : base(baseAspects, childSystemTag)
        {
            // Like the other job, it rejects only a null project; changedDeviceAddresses may be
            // null.
            if (frameProject == null)
            {
                throw new ArgumentNullException("frameProject");
            }

            _childSystemTag = childSystemTag;
            _frameProject = frameProject;
            _changedDeviceAddresses = changedDeviceAddresses;
            _protocolId = protocolId;
        }

        protected override void ExecuteImpl()
        {
            try
            {
                var childNode = GetChildNode(_frameProject, _childSystemTag);

                if (childNode == null)
                {
                    return;
                }

                var parentNodes = childNode.ParentNodes;

                if (parentNodes != null)
                {
                    foreach (var parentNode in parentNodes)
                    {
                        var dtm = _frameProject.DTMs[parentNode.NodeID] as DtmListItemBase;

                        if (dtm != null)
                        {
                            dtm.OnAddressInfoChanged(_childSystemTag, _protocolId, _changedDeviceAddresses);
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Errors end the forwarding to the remaining parents and are logged only if a
                // DtmTopology with a logging aspect is available.
                if (_frameProject != null)
                {
                    var dtmTopology = _frameProject.Topology as DtmTopology;

                    if (dtmTopology != null && dtmTopology.EventLoggingAspect != null)
                    {
                        string error = String.Format(
                            CultureInfo.InvariantCulture,
                            CommChannelContainerResources.AddressInfoChangedEventJobExceptionWhileForwardingNotificationToParent,
                            exception);

                        dtmTopology.EventLoggingAspect.LogEvent(
                            LogEventTypeEnum.exception,
                            TracingCategory,
                            error,
                            exception);
                    }
                }
            }
        }

        protected override object GetResultImpl()
        {
            return null;
        }

        protected override void CleanupImpl()
        {
            _frameProject = null;
        }
    }
}
