using System;
using MelmeNix.Runtime.ComponentImplementation.IO;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using Fdt.FrameComponent.Utilities;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Events
{
    /// <summary>
    /// Represents a job to notify the owning frame about topology changes via the GeneralChildDataChanged event.
    /// </summary>
    internal class GeneralChildDataChangedEventJob : AsynchronousCallbackJob
    {
        #region Fields

        private readonly Guid _childDtmSystemTag;

        private readonly ReferenceHolder _containerHolder;

        private Fdt2DtmContainer _parentDtmContainer;

        #endregion

        #region Con- / Destructor
        /// <summary>
        /// Initializes a new instance of the <see cref="GeneralChildDataChangedEventJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="childDtmSystemTag">The system tag of the DTM that has updated its device or instance data.</param>
        /// <param name="parentDtmContainer">The parent DtmContainer.</param>
        public GeneralChildDataChangedEventJob(BaseAspects baseAspects, Guid childDtmSystemTag, Fdt2DtmContainer parentDtmContainer)
            : base(baseAspects, childDtmSystemTag)
        {
            _childDtmSystemTag = childDtmSystemTag;
            _parentDtmContainer = parentDtmContainer;
            // The holder registers this job in the parent container's task references until
            // cleanup, which keeps the container in use while the notification is pending.
            _containerHolder = new ReferenceHolder(_parentDtmContainer.TaskReferences, this, "GeneralChildDataChangedEventJob");
        }

        #endregion

        #region SynchronousJob Implementation

        /// <summary>
        /// <see cref="SynchronousCallbackJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            // Notifies only the one parent container given at construction, unlike the data-info
            // jobs, which notify every parent in the topology.
            _parentDtmContainer.OnGeneralChildDataChanged(_childDtmSystemTag);
        }

        /// <summary>
        /// <see cref="SynchronousCallbackJob.CleanupImpl"/>
        /// </summary>
        protected override void CleanupImpl()
        {
            // Releases the task reference taken in the constructor. If this is skipped, the parent
            // container stays referenced.
            _containerHolder.Dispose();
            _parentDtmContainer = null;
        }

        /// <summary>
        /// <see cref="SynchronousCallbackJob.GetResultImpl"/>
        /// </summary>
        protected override object GetResultImpl()
        {
            return null;
        }

        #endregion
    }
}
