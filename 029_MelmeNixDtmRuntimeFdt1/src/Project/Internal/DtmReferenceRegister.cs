using System;
using System.Collections.Generic;

namespace MelmeNix.DtmRuntime.Fdt1.Project.Internal
{
    /// <summary>
    /// This class helps to manage references to an DTM. Its optimized for the case when multiple users requires multiple references. This can be the case in function module and called functions registering references for intercommunication.
    /// Because of the fact, that a DTM reference here in FDT ist the poiter to the wrapped IDTM instance the instance pointer changes when the instance is loaded the first time and each time when the instance is unloaded and loaded again.
    /// This class managed the loading an unloading of an DTM and - more important - the wrapping of the DTM referece with a unique id.
    /// </summary>
    internal class DtmReferenceRegister
    {


        #region fields

        /// <summary>
        /// The owner of the references managed by this instance.
        /// </summary>
        private readonly IDtmContainer owner;

        /// <summary>
        /// The DTM container manager, that is used to load new DTMs.
        /// </summary>
        private readonly IDtmContainerManager dtmContainerManager;

        /// <summary>
        /// All currently DTM references, registered by this container.
        /// </summary>
        private readonly IDictionary<Guid, DtmRegisterReference> references;

        /// <summary>
        /// Thread safe object.
        /// </summary>
        private readonly object syncRoot;

        #endregion


        #region constructors

        /// <summary>
        /// Default constructor.
        /// </summary>
        /// <param name="dtm">The owner of the references managed by this instance.</param>
        /// <param name="dtmContainerManager">The DTM container manager, that is used to load new DTMs.</param>
        internal DtmReferenceRegister(IDtmContainer dtm, IDtmContainerManager dtmContainerManager)
        {
            this.owner = dtm;
            this.syncRoot = new object();
            this.dtmContainerManager = dtmContainerManager;
            this.references = new Dictionary<Guid, DtmRegisterReference>();
        }

        #endregion


        #region public and internal methods

        /// <summary>
        /// Returns a DTM for a given system tag. If the system tag is already handled by this DTM a wrapper to an already existing DTM is returned. 
        /// Otherwise a new DTM (which has to be closed later) will be loaded and a wrapper to this DTM will be returned.
        /// </summary>
        /// <param name="systemTag">The system tag of the DTM, that is needed.</param>
        /// <returns>The wrapper to an wrapped DTM.</returns>
        internal IDtmContainer GetDtmForSystemTag(Guid systemTag)
        {
            lock (this.syncRoot)
            {
                // A second request for the same system tag reuses the entry and only raises its
                // count, so each Get must be paired with one Release.
                if (this.references.TryGetValue(systemTag, out DtmRegisterReference dtmRef))
                {
                    dtmRef.IncrementReferences();
                }
                else
                {
                    // The holder is disposed when this block ends, so the entry keeps only the
                    // container and the reference registered on it; that registration is what
                    // keeps the DTM loaded after the holder is gone.
                    using var dtmHolder = this.dtmContainerManager.LoadDtm(systemTag);

                    // A new entry starts with a count of one, which stands for this caller's
                    // request.
                    dtmRef = new DtmRegisterReference(dtmHolder.DtmContainer, this.owner, Locals.LocStringFdt1.DtmRuntime_DtmReferenceRegister_RegisterReference_LogText);
                    this.references.Add(systemTag, dtmRef);
                }

                return dtmRef.GetDtm();
            }
        }

        /// <summary>
        /// Releases a DTM reference for a given system tag.
        /// </summary>
        /// <param name="systemTag">The system tag of the DTM reference, that is not needed anymore.</param>
        /// <returns>True, if the DTM reference was found, otherwise false.</returns>
        internal bool ReleaseDtmForSystemTag(Guid systemTag)
        {
            lock (this.syncRoot)
            {
                // Unknown tags, including tags already fully released, return false instead of
                // throwing.
                if (!this.references.TryGetValue(systemTag, out DtmRegisterReference dtmRef))
                {
                    return false;
                }
    
                // A false result means the count reached zero and the entry has already
                // unregistered itself, so it is dropped from the map; a later Get for the tag
                // loads the DTM again.
                if (!dtmRef.DecrementReferences())
                {
                    this.references.Remove(systemTag);
                }

                return true;
            }
        }

        /// <summary>
        /// Releases all registered DTMs, that were loaded by this instance.
        /// </summary>
        internal void ReleaseAllDtms()
        {
            lock (this.syncRoot)
            {
                // Every entry is unregistered once, whatever its count, so outstanding Get calls
                // no longer need matching Releases after this.
                foreach (DtmRegisterReference dtmRegisterReference in this.references.Values)
                {
                    dtmRegisterReference.Unregister();
                }

                this.references.Clear();
            }
        }

        #endregion


        #region subclasses

        /// <summary>
        /// Helpers class that carries all additional state information for registered DTMs.
        /// </summary>
        private sealed class DtmRegisterReference
        {
            /// <summary>
            /// The referenced DTM.
            /// </summary>
            private IDtmContainer dtm;

            /// <summary>
            /// The DTM reference register id of the referenced DTM.
            /// </summary>
            private readonly Guid referenceId;

            /// <summary>
            /// Thread safe object.
            /// </summary>
            private readonly object syncRoot;

            /// <summary>
            /// The number of references, that are registered by the <see cref="DtmReferenceRegister.GetDtmForSystemTag(Guid)"/>.
            /// </summary>
            private int referenceCount;


            /// <summary>
            /// Default constructor.
            /// </summary>
            /// <param name="dtm">The referenced DTM.</param>
            /// <param name="owner">The owner of the reference.</param>
            /// <param name="purpose">The purpose of the reference.</param>
            public DtmRegisterReference(IDtmContainer dtm, object owner, string purpose)
            {
                // The DTM is set before registering because the registration is made on that DTM's
                // reference list, and the returned id is needed later to unregister.
                this.SetDtm(dtm);
                this.referenceId = dtm.DtmReferences.Register(owner, purpose);
                this.syncRoot = new object();
                this.referenceCount = 1;
            }


            /// <summary>
            /// Returns the referenced DTM.
            /// </summary>
            public IDtmContainer GetDtm()
            {
                return this.dtm;
            }

            /// <summary>
            /// Sets the referenced DTM.
            /// </summary>
            /// <param name="dtm">The referenced DTM.</param>
            private void SetDtm(IDtmContainer dtm)
            {
                this.dtm = dtm;
            }

            /// <summary>
            /// Increments thre number of references, that are registered by the <see cref="DtmReferenceRegister.GetDtmForSystemTag(Guid)"/>.
            /// </summary>
            public void IncrementReferences()
            {
                lock (this.syncRoot)
                {
                    this.referenceCount++;
                }
            }

            /// <summary>
            /// Decrements thre number of references, that are registered by the <see cref="DtmReferenceRegister.GetDtmForSystemTag(Guid)"/>.
            /// </summary>
            public bool DecrementReferences()
            {
                lock (this.syncRoot)
                {
                    // Decrementing at zero throws instead of going negative.
                    if (this.referenceCount == 0)
                    {
                        throw new InvalidOperationException(Locals.LocStringFdt1.Dtm_DtmReference_Decrement_LogText);
                    }
                    else
                    {
                        this.referenceCount--;
                    }

                    // Example: a count of 2 becomes 1 and returns true; a count of 1 becomes 0,
                    // the reference is unregistered and false is returned.
                    bool referenceCounterDecremented = this.referenceCount > 0;

                    if (!referenceCounterDecremented)
                    {
                        this.Unregister();
                    }

                    return referenceCounterDecremented;
                }
            }

            /// <summary>
            /// Unregisters the reference.
            /// </summary>
            public void Unregister()
            {
                lock (this.syncRoot)
                {
                    // A second call is a no-op, because the first call clears the DTM; this keeps
                    // a zero-count release followed by ReleaseAllDtms from unregistering twice.
                    if (this.GetDtm() == null)
                    {
                        return;
                    }

                    this.GetDtm().DtmReferences.Unregister(this.referenceId);
                    this.SetDtm(null);
                }
            }
        }

        #endregion
    }
}
