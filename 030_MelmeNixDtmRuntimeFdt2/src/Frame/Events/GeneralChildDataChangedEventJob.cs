using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Events
{
    /// <summary>
    /// Job for calling the OnGeneralChildDataChanged() function in its own worker thread
    /// </summary>
    internal class GeneralChildDataChangedEventJob : AsynchronousCallbackJob
    {
        /// <summary>
        /// DTM whose data have changed
        /// </summary>
        private readonly Guid _deviceDtmTag;

        /// <summary>
        /// Reference to the container of the DTM that processes the event
        /// </summary>
        private readonly ReferenceHolder _parentContainerReference;

        /// <summary>
        /// Container of the DTM that processes the event
        /// </summary>
        private IDtmContainer _parentContainer;

        /// <summary>
        /// Public ctor
        /// </summary>
        public GeneralChildDataChangedEventJob (IBaseAspects baseAspects,
            Guid deviceDtmTag,
            IDtmContainer container)
            : base (baseAspects, deviceDtmTag)
        {
            _deviceDtmTag = deviceDtmTag;
            _parentContainer = container;
            // The ReferenceHolder registers this job in the container's task references until
            // CleanupImpl disposes it.
            _parentContainerReference = new ReferenceHolder (_parentContainer.TaskReferences,
                this,
                "GeneralChildDataChangedEventJob");
        }

        /// <inheritdoc />
        protected override void ExecuteImpl ()
        {
            // Using the dtm container we are able to find the related DTM
            ((IDtmContainerFdt2) _parentContainer).OnGeneralChildDataChanged (_deviceDtmTag);
        }

        /// <inheritdoc />
        protected override void CleanupImpl ()
        {
            _parentContainerReference.Dispose ();
            // Cleared after disposing the holder so the job no longer keeps the container alive.
            _parentContainer = null;
        }

        /// <inheritdoc />
        protected override object GetResultImpl ()
        {
            return null;
        }
    }
}
