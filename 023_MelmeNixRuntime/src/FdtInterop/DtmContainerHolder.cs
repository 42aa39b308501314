/*
 * Holds one registered client reference on a DTM container for the lifetime of a disposable scope.
 * The constructor registers the owner with the container's ClientReferences and keeps the returned
 * id. Dispose unregisters that id once and clears the container, so the holder is meant for a
 * using block.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using System;

    /// <summary>
    /// Temporarily holds a DTM Container its reference counter.
    /// </summary>
    internal class DtmContainerHolder : IDisposable
    {
        private readonly Guid _refId;

        /// <summary>
        /// Both checks run before registration, so a rejected call leaves no reference behind; a
        /// null description falls back to a fixed text.
        /// </summary>
        public DtmContainerHolder(IDtmContainer dtmContainer, object owner, string description = null)
        {
            if (dtmContainer == null)
            {
                throw new ArgumentNullException("dtmContainer");
            }
            if (owner == null)
            {
                throw new ArgumentNullException("owner", "Owner is required for tracking and debugging");
            }

            DtmContainer = dtmContainer;
            _refId = DtmContainer.ClientReferences.Register(owner, description ?? "Hold DTM Container temporarily");
        }

        public IDtmContainer DtmContainer { get; private set; }

        /// <summary>
        /// Clearing DtmContainer after unregistering makes a second Dispose a no-op and leaves the
        /// property null for later readers.
        /// </summary>
        public void Dispose()
        {
            if (DtmContainer != null)
            {
                DtmContainer.ClientReferences.Unregister(_refId);
                DtmContainer = null;
            }
        }
    }
}
