using System;
using Fdt;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame
{
    /// <summary>
    /// Job to notify parent DTMs of address information changes.
    /// </summary>
    internal class AddressInfoChangedEventJob : AsynchronousCallbackJob
    {
        /// <summary>
        /// Child system tag.
        /// </summary>
        private Guid _childSystemTag;

        /// <summary>
        /// Id of the protocol that changed the addresses.
        /// </summary>
        private Guid _protocolId;
        
        /// <summary>
        /// List of changed device addresses.
        /// </summary>
        private FdtList<IdReference> _changedDeviceAddresses;

        /// <summary>
        /// Instance of the project (with Topology).
        /// </summary>
        private IFrameProject _frameProject;


        /// <summary>
        /// createst a new instance of AddressInfoChangedEventJob.
        /// </summary>
        /// <param name="baseAspects">current base aspects.</param>
        /// <param name="childSystemTag">the system tag of the child from which the address information changed.</param>
        /// <param name="protocolId">the id of the protocol that changed the addresses.</param>
        /// <param name="changedDeviceAddresses">The list (in item.Id) of changed device addresses.</param>
        /// <param name="frameProject">current frame project.</param>
        public AddressInfoChangedEventJob(BaseAspects baseAspects, Guid childSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses, IFrameProject frameProject)
            : base(baseAspects)
        {
            // Only the project is checked; the address list may be null and is passed to the
            // parents unchanged.
            if (frameProject == null)
            {
                throw new ArgumentNullException("frameProject");
            }
            _childSystemTag = childSystemTag;
            _frameProject = frameProject;
            _changedDeviceAddresses = changedDeviceAddresses;
            _protocolId = protocolId;
        }

        /// <summary>
        /// implementation of the job to use async multi threading executor.
        /// </summary>
        protected override void ExecuteImpl()
        {
            try
            {
                // The child may no longer be in the topology by the time the job runs, in which
                // case nothing is forwarded.
                var childNode = GetChildNode(_frameProject, _childSystemTag);

                if (childNode == null)
                {
                    return;
                }

                var parentNodes = childNode.ParentNodes;

                if (parentNodes != null)
                {
                    // Every parent of the child is notified, one after another, with the same
                    // address list.
                    foreach (ITopologyNode parentNode in parentNodes)
                    {
                        // Parents whose list entry is not a DtmListItemBase are skipped without
                        // notice.
                        MelmeNix.Runtime.ComponentImplementation.Project.DtmListItemBase parentDtm = _frameProject.DTMs[parentNode.NodeID] as MelmeNix.Runtime.ComponentImplementation.Project.DtmListItemBase;

                        // A failure in one parent ends the loop, so later parents are not
                        // notified; the exception is only logged.
                        if (parentDtm != null)
                        {
                            parentDtm.OnAddressInfoChanged(_childSystemTag, _protocolId, _changedDeviceAddresses);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // The project can be null here once cleanup has run, so it is checked again before
                // logging.
                if (_frameProject != null)
                {
                    MelmeNix.Runtime.ComponentImplementation.Project.DtmTopology topology = _frameProject.Topology as MelmeNix.Runtime.ComponentImplementation.Project.DtmTopology;

                    // Without a DtmTopology carrying an event logging aspect, the exception is
                    // swallowed unlogged.
                    if (topology != null && topology.EventLoggingAspect != null)
                    {
                        string logMessage = String.Format(System.Globalization.CultureInfo.InvariantCulture, MelmeNix.Runtime.Resources.CommChannelContainerResources.AddressInfoChangedEventJobExceptionWhileForwardingNotificationToParent, exc);
                        topology.EventLoggingAspect.LogEvent(LogEventTypeEnum.exception, base.TracingCategory, logMessage, exc);
                    }
                }
            }
        }

        /// <summary>
        /// returns always null as this job doesn't have a result.
        /// </summary>
        /// <returns>returns always null.</returns>
        protected override object GetResultImpl()
        {
            return null;
        }

        /// <summary>
        /// Cleanup the job if it is not used anymore (e.g. workers have stopped to execute or thread has been killed).
        /// </summary>
        protected override void CleanupImpl()
        {
            // Dropping the project reference lets it be collected even if this job object is kept
            // alive.
            _frameProject = null;
        }
    }
}
