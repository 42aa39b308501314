#pragma warning disable

namespace MelmeNix.DtmRuntime
{
    using System;
    using MelmeNix.DtmRuntime;
    
    
    /// <summary>
    /// A class to store DtmContainer references with an AddRef/Release logic
    /// </summary>
    public sealed class DtmContainerHolder : System.IDisposable
    {

        private IDtmContainer dtmContainer;
        
        /// <summary>
        /// Registration number for the container
        /// </summary>
        private readonly Guid registrationNumber;

        /// <param name="dtmContainer">The DtmContainer to register</param>
        /// <param name="owner">The owner of the DTM holding a reference (for reference tracking)</param>
        /// <param name="description">A describtion of the of the ownership (optional, for debugging purposes only!)</param>
        public DtmContainerHolder(IDtmContainer dtmContainer, object owner, string description = null) 
        {
            if (dtmContainer == null) 
            {
                throw new ArgumentNullException("dtmContainer");
            }
            if (owner == null) 
            {
                throw new ArgumentNullException("owner", "dtmContainerOwner");
            }
            // The container must be set first, because the registration below reaches it through
            // the DtmContainer property.
            SetDtmContainer (dtmContainer);
            // The registration number is the only handle for unregistering, so each holder
            // accounts for exactly one reference.
            registrationNumber = DtmContainer.ClientReferences.Register (owner, description ?? "DtmContainerHolder");
        }
        
        public IDtmContainer DtmContainer {
            get {
                return this.dtmContainer as IDtmContainer;
            }
        }

        /// <summary>
        /// Sets this.DtmContainer without informing DtmContainer about it
        /// </summary>
        private void SetDtmContainer(IDtmContainer hiddenContainer) {
            this.dtmContainer = hiddenContainer;
        }

        /// <summary>
        /// Duplicates DtmContainerHolder. Can only be called on valid DtmContainerHolder instances (e.g. not disposed!).
        /// </summary>
        public DtmContainerHolder Duplicate(object owner, string description = null) 
        {
            if (owner == null) 
            {
                throw new ArgumentNullException("owner", "dtmContainerOwner");
            }
            // A disposed holder has a null container and can no longer be duplicated.
            if (this.DtmContainer == null) 
            {
                throw new InvalidOperationException("Can only duplicate valid DtmContainerHolder instances!");
            }
            
            // The copy registers its own reference under the new owner, so each holder must be
            // disposed on its own.
            return new DtmContainerHolder(this.DtmContainer, owner, description);
        }

        public void Dispose() 
        {
            // Clearing the container after unregistering makes a second Dispose do nothing, so the
            // reference is never released twice.
            if (DtmContainer != null)
            {
                DtmContainer.ClientReferences.Unregister(this.registrationNumber);
                SetDtmContainer (null);
            }
        }
    }
}
