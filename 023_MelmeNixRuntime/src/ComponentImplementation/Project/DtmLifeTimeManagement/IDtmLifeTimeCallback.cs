using System;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    /// <summary>
    /// Callbacks from a container to its lifetime manager.
    /// </summary>
    interface IDtmLifeTimeCallback
    {
        /// <summary>
        /// An interface extension to announce a DTMcontainer that it is started (it initiated the DTM) to this component
        /// <param name="container">the initiating DTMcontainer</param>
        /// <param name="succeed">startup success parameter</param>
        /// </summary>
        void OnContainerStarted(IDtmContainer container, bool succeed);

        /// <summary>
        /// Returning false vetoes the release.
        /// </summary>
        bool OnContainerReleasing(IDtmContainer container);

        /// <summary>
        /// Reports the end of a release; succeed is false when the release failed.
        /// </summary>
        void OnContainerReleased(IDtmContainer container, bool succeed);

        /// <summary>
        /// Lets the container check other plug-ins without a direct reference to the manager.
        /// </summary>
        bool IsDtmActive(Guid systemTag);
    }
}
