using System;
using System.Linq;
using MelmeNix.DtmRuntime.Common;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Data.DocumentVersions;

namespace MelmeNix.Runtime.Data
{
    /// <summary>
    /// This class provides the basic interaction with the Database.
    /// Handles locking and loading, renewing and flushing data.
    /// No serialization is provided beside a minimal utility infrastructure.
    /// </summary>
    /// <remarks>
    /// Callbacks: DBRecord, Helper.
    /// </remarks>
    abstract class DatabaseInteractor : IDisposable, IFlushable, ILockable
    {
        private event LockedEventHandler eventLocked;
        private event LockedEventHandler eventUnlocked;
        private event DataChangedEventHandler eventDataChanged;
        private event RecordChangedEventHandler eventRecordChanged;
        /// <summary>
        /// Event that is raised after the device data has 
        /// been locked by somebody.
        /// </summary>
        public event LockedEventHandler Locked
        {
            add { this.eventLocked += value; }
            remove { this.eventLocked -= value; }
        }

        /// <summary>
        /// Event that is raised after the device data has 
        /// been unlocked.
        /// In this class unlock could also mean that another user
        /// has been overwritten by ourself after a flush. In this 
        /// case it may happen that the parameter no longer 
        /// represents the IDataInfoProvider that owns this data object.
        /// If this data object is derived from a pure device IODD parameters
        /// the second parameter is null.
        /// </summary>
        public event LockedEventHandler Unlocked
        {
            add { this.eventUnlocked += value; }
            remove { this.eventUnlocked -= value; }
        }

        /// <summary>
        /// Event that is raised after the device data has been 
        /// reloaded from the database, as a result of a 
        /// call of the Flush method.
        /// </summary>
        public event DataChangedEventHandler DataChanged
        {
            add { this.eventDataChanged += value; }
            remove { this.eventDataChanged -= value; }
        }

        /// <summary>
        /// Event that is raised when another client changed the data.
        /// The Client is informed after it has been saved.
        /// </summary>
        public event RecordChangedEventHandler RecordChanged
        {
            add { this.eventRecordChanged += value; }
            remove { this.eventRecordChanged -= value; }
        }

        /// <summary>
        /// We hold an exclusive lock to the database record, obtained
        /// in read-write mode and released on dispose.
        /// </summary>
        private bool holdsLock = false;

        private bool disposed = false;

        // our private CA object
        /// <summary>
        /// Lazy construction of our custom attributes member
        /// </summary>
        private CustomAttributes customAttributes = null;
        /// <summary>
        /// TRUE while TriggerDataChangedEvent() is running.
        /// </summary>
        /// <remarks>
        /// Record change notifications raised by the database during
        /// this time are not forwarded by the RecordChanged event.
        /// </remarks>
        private bool eventTransfer = false;

        // holdsTemporaryLock is set when Lock() has locked the database
        // record and reset when Unlock() has released it again.
        private bool holdsTemporaryLock = false;

        // the database record we operate on
        private IDBRecord2 dbrecord = null;

        /// <summary>
        /// private constructor used by all specializations.
        /// Parameter 2 must not be null!
        /// </summary>
        /// <param name="helper"></param>
        /// <param name="record"></param>
        protected DatabaseInteractor(IDataInfoProvider helper, IDBRecord2 record)
        {
            // The order matters: DbRecord and Helper must be set before RegisterEvents() and
            // LockExclusive(), because both read DbRecord and LockExclusive() reads
            // Helper.AccessMode. A null helper therefore fails here with a NullReferenceException.
            this.DbRecord = record;
            this.SetHelper(helper);

            this.disposed = false;
            this.holdsTemporaryLock = false;
            this.eventTransfer = false;
            this.RegisterEvents();
            // When DbRecord is null, Lock() reports success, so holdsLock becomes TRUE although no
            // record is locked. UnlockExclusive() copes with this through its null check.
            this.LockExclusive();
        }

        /// <summary>
        /// TRUE if we hold either the exclusive or a temporary lock
        /// to the database record.
        /// </summary>
        public bool HoldsLock
        {
            // This covers both the exclusive lock taken at construction and a temporary lock taken
            // by Lock().
            get { return this.holdsLock || this.holdsTemporaryLock; }
        }

        /// <summary>
        /// TRUE if the database record is locked.
        /// </summary>
        public bool IsLocked
        {
            get
            {
                // Without a record the data counts as unlocked, which lets FlushData(byte[]) go on
                // to Lock().
                if (this.DbRecord == null)
                    return false;

                return this.DbRecord.IsLocked;
            }
        }

        private void SetHelper(IDataInfoProvider helper)
        {
            // We allow to change the value to null.
            this.Helper = helper;
        }

        /// <summary>
        /// The device helper object this data object belongs to.
        /// </summary>
        public IDataInfoProvider Helper { get; private set; }

        /// <summary>
        /// We have provided read-only access to the XML data string
        /// for the custom attributes so that the persistence building
        /// blocks may evaluate it while serializing the complete EDD
        /// to the project database.
        /// </summary>
        internal string CustomAttributesXml
        {
            // Each read goes to the database through LoadData and each write saves and may lock.
            // No value is cached.
            get { string value; this.LoadData(out value); return value; }
            set { this.FlushData(value); }
        }

        /// <summary>
        /// Epi 6283: Setter was added to support chunking communication.
        /// </summary>
        protected IDBRecord2 DbRecord
        {
            get { return this.dbrecord; }
            set { this.dbrecord = value; }
        }
        #region IDisposable Members

        /// <summary>
        /// Disposes the object.
        /// </summary>
        public void Dispose()
        {
            // correctly dispose in multiple disposes
            if (this.disposed)
                return;

            // Done while the object is still usable: UnlockExclusive() needs DbRecord and
            // holdsLock before anything is torn down.
            this.UnlockExclusive();

            // The flag is set before the remaining steps, so a second Dispose() returns early even
            // if one of them throws.
            this.disposed = true;


            if (this.customAttributes != null)
            {
                this.customAttributes.Dispose();
                this.customAttributes = null;
            }

            // Handlers must be removed from the record before the helper is released, or the
            // record would keep this object alive and keep raising events on it.
            this.UnregisterEvents();


            // The subclass cleanup still sees a valid Helper and DbRecord at this point.
            this.DisposeInternal();

            // Release our reference to our device data helper.
            if (this.Helper != null)
                this.SetHelper(null);
        }

        /// <summary>
        /// Disposes the internal object.
        /// </summary>
        protected abstract void DisposeInternal();

        #endregion

        #region ILockable Members
        /// <summary>
        /// If HoldsLock is FALSE this is the only way of actively
        /// locking the Lockable object to be able to call refresh or flush.
        /// The method will most likely fail, however, if HoldsLock is FALSE.
        /// </summary>
        /// <returns>FALSE if temporary lock could not be established.</returns>
        public bool Lock(out UserInformation owner)
        {
            // Without a record there is nothing to lock, so this counts as success with no owner.
            if (this.DbRecord == null)
            {
                owner = null;
                return true;
            }

            // In ReadOnly mode no lock is ever taken, and the caller gets FALSE instead of an
            // exception.
            if (this.Helper.AccessMode == DataAccessModeEnum.ReadOnly)
            {
                owner = null;
                return false;
            }

            // An exclusive or temporary lock already held is reported as success, with ourselves
            // as the owner, and no second lock is taken.
            if (this.HoldsLock)
            {
                owner = this.Helper.UserInformation;
                return true;
            }

            // On failure, owner is set by the record and carried in the exception, so callers can
            // see who holds the record.
            bool locked = this.DbRecord.Lock(this.Helper.UserInformation, out owner);
            if (locked == false)
            {
                throw new DBAdapterRecordLockException(this.Helper, owner,
                        DataLayerMessagesResources.GenericLockError);
            }

            // This is set only after the record accepted the lock. holdsLock is left alone here;
            // LockExclusive() sets it from the return value.
            this.holdsTemporaryLock = true;

            return true;
        }

        /// <summary>
        /// Unlocks the document object.
        /// If the object is blocked we just forget this.
        /// </summary>
        public void Unlock()
        {
            try
            {
                // In ReadWrite mode or while the exclusive lock is held, this returns without
                // touching the record, so holdsTemporaryLock stays set.
                if (this.Helper.AccessMode == DataAccessModeEnum.ReadWrite
                        || this.holdsLock)
                    return;

                if (this.DbRecord == null)
                    return;

                this.DbRecord.Unlock();

                // This flag is only reset after the record's Unlock() returned. If that call
                // throws, the flag stays TRUE and the exception is swallowed below.
                this.holdsTemporaryLock = false;
            }
            catch
            {
                // For some reasons our lock has already been invalidated.
            }
        }

        /// <summary>
        /// If HoldsLock is TRUE that is if this object is the only writer and owner of
        /// the lock, this method can be used to flush the device data to the Database.
        /// If the owner changed meanwhile an option makes it possible to overrule the current owner,
        /// though.
        /// </summary>
        /// <exception cref="DBAdapterRecordWriteException">Database write access went wrong.</exception>
        /// <exception cref="DBAdapterRecordLockException">Database records can not be locked.</exception>
        public virtual void Flush()
        {
            try
            {
                byte[] data = this.Serialize();

                this.FlushData(data);
            }
            catch (Exception x)
            {
                throw new DBAdapterRecordWriteException(this.Helper,
                            DataLayerMessagesResources.GenericWriteError, x);
            }
        }

        /// <summary>
        /// Call this method to refresh the data of the document generation
        /// from the database.
        /// In other words the underlying device object is solely synchronized
        /// with the database. All data from the former memory instance will be disposed.
        /// During the refresh process the device object will temporarily be read-locked.
        /// Is there is currently an exclusive lock the method will fail.
        /// </summary>
        /// <exception cref="DBAdapterRecordWriteException">Database write access went wrong.</exception>
        public virtual void Refresh()
        {
            byte[] data;
            try
            {
                // A null result is turned into a read exception, but the catch below wraps it
                // again as a generic read error.
                this.LoadData(out data);

                if (data == null)
                    throw new DBAdapterRecordReadException(this.Helper, DataLayerMessagesResources.LoadEngineeringDataGotNull);
            }
            catch (Exception x)
            {
                throw new DBAdapterRecordReadException(this.Helper,
                                DataLayerMessagesResources.GenericReadError, x);
            }


            try
            {
                this.Deserialize(data);
            }
            catch (FdtVersionDisabledException)
            {
                // This version exception passes through unwrapped so callers can handle it
                // specifically. All other failures become DBAdapterRecordReadException.
                throw;
            }
            catch (Exception x)
            {
                throw new DBAdapterRecordReadException(this.Helper,
                                DataLayerMessagesResources.GenericReadError, x);
            }
        }
        #endregion

        #region Event Propagation
        /// <summary>
        /// Triggers a data changed notification at the database record.
        /// Record change notifications caused by this call are not forwarded
        /// by the RecordChanged event of this object.
        /// </summary>
        public virtual void TriggerDataChangedEvent(string partId, string projectId)
        {
            // This flag must be set before the record call and cleared in finally, otherwise a
            // throwing call would suppress every later RecordChanged notification.
            this.eventTransfer = true;
            try
            {
                if (this.DbRecord != null)
                    this.DbRecord.TriggerDataChangedEvent(partId, projectId);
            }
            finally
            {
                this.eventTransfer = false;
            }
        }
        #endregion

        /// <summary>
        /// Send the actual event.
        /// </summary>
        /// <param name="partId"></param>
        internal void OnDataChanged(string partId)
        {
            // The delegate is copied first so that a handler removed between the null check and
            // the call cannot cause a NullReferenceException. The same applies to the other
            // handlers.
            DataChangedEventHandler eventHandler = this.eventDataChanged;
            if (eventHandler == null)
                return;
            eventHandler(this, partId);
        }

        /// <summary>
        /// Register our events from the database.
        /// </summary>
        protected void RegisterEvents()
        {
            if (this.DbRecord == null)
                return;

            DBRecordEvents2 events = this.DbRecord.Events;

            if (events == null)
                return;

            // These subscriptions must be matched one to one in UnregisterEvents(). Calling this
            // twice would deliver each notification twice.
            events.Locked += new DBRecordEvents2.DbRecordLockEventHandler(this.OnRecordLocked);
            events.Unlocked += new DBRecordEvents2.DbRecordLockEventHandler(this.OnRecordUnlocked);
            events.DataChanged += new DBRecordEvents2.DbRecordDataChangedEventHandler(this.OnDataChanged);
        }

        /// <summary>
        /// Obtain an exclusive lock for this device data.
        /// If it succeeds we can unlock in dispose, otherwise no unlock
        /// will take place.
        /// </summary>
        protected void LockExclusive()
        {
            // This makes repeated calls harmless; the exclusive lock is taken at most once.
            if (this.holdsLock)
                return;

            // Only ReadWrite mode takes the exclusive lock. Other modes leave holdsLock FALSE and
            // later writes lock temporarily.
            if (this.Helper.AccessMode == DataAccessModeEnum.ReadWrite)
            {
                UserInformation userInfo;
                // Lock() never returns FALSE in ReadWrite mode: it either succeeds or throws
                // DBAdapterRecordLockException. The check below only covers a FALSE result.
                this.holdsLock = this.Lock(out userInfo);

                if (holdsLock == false)
                {
                    throw new DBAdapterRecordLockException(this.Helper, userInfo,
                                DataLayerMessagesResources.ExclusiveLockFailure);
                }
            }
        }

        /// <summary>
        /// Flushing with a serialized data stream. The data stream may also be
        /// generated by other means and transfers ownership to the flush method.
        /// </summary>
        /// <param name="data"></param>
        protected void FlushData(byte[] data)
        {
            if (this.Helper.AccessMode == DataAccessModeEnum.ReadOnly)
                throw new DBAdapterRecordWriteException(this.Helper,
                    DataLayerMessagesResources.OnlyInReadMode);

            bool unlockOnFail = false; // In error case release lock if we have set it ourself.

            try
            {
                // This byte overload skips locking when the record is already locked by anyone.
                // The string overload below only checks HoldsLock.
                if (!this.holdsLock && !this.IsLocked)
                {
                    UserInformation user;
                    // Lock() throws instead of returning FALSE in ReadWrite mode, so a TRUE here
                    // means the save is covered by a lock. This is also TRUE when a temporary lock
                    // was already held, and then the finally block releases that earlier lock as
                    // well.
                    unlockOnFail = this.Lock(out user);
                }
            }
            catch (Exception x)
            {
                // Lock failures are wrapped with a null owner, so the owner reported by Lock() is
                // lost here.
                throw new DBAdapterRecordLockException(this.Helper, null,
                                DataLayerMessagesResources.GenericLockError, x);
            }

            try
            {
                this.SaveData(data);
            }
            catch (Exception x)
            {
                throw new DBAdapterRecordWriteException(
                    this.Helper, DataLayerMessagesResources.GenericAccessError, x);
            }
            finally
            {
                // Despite its name, unlockOnFail is honoured on success too: the lock taken for
                // this save is released in every case.
                if (unlockOnFail)
                    this.Unlock();
            }

        }

        protected void FlushData(string data)
        {
            if (this.Helper.AccessMode == DataAccessModeEnum.ReadOnly)
                throw new DBAdapterRecordWriteException(this.Helper,
                    DataLayerMessagesResources.OnlyInReadMode);

            bool unlockOnFail = false; // In error case release lock if we have set it ourself.

            try
            {
                // Unlike the byte overload, this locks even when the record is already locked by
                // someone else. That lets a foreign lock make Lock() throw instead of saving.
                if (!this.HoldsLock)
                {
                    UserInformation user;
                    unlockOnFail = this.Lock(out user);
                }
            }
            catch (Exception x)
            {
                throw new DBAdapterRecordLockException(this.Helper, null,
                                DataLayerMessagesResources.GenericLockError, x);
            }

            try
            {
                this.SaveData(data);
            }
            catch (Exception x)
            {
                throw new DBAdapterRecordWriteException(
                    this.Helper, DataLayerMessagesResources.GenericAccessError, x);
            }
            finally
            {
                if (unlockOnFail)
                    this.Unlock();
            }
        }

        /// <summary>
        /// Saves the data to the database record.
        /// </summary>
        /// <param name="data"></param>
        protected abstract void SaveData(byte[] data);
        protected abstract void SaveData(string data);

        /// <summary>
        /// Loads the data from the database record.
        /// </summary>
        /// <returns></returns>
        protected abstract void LoadData(out byte[] data);
        protected abstract void LoadData(out String data);

        /// <summary>
        /// Returns the reference to our custom attributes object.
        /// This method is used by the specialization.
        /// </summary>
        /// <returns></returns>
        protected ICustomAttributes GetCustomAttributes()
        {
            // The object is created lazily on first use. After Dispose() it is null again, so a
            // later call would create a fresh one.
            return (this.customAttributes == null)
                ? (this.customAttributes = new CustomAttributes(this))
                : this.customAttributes;
        }

        /// <summary>
        /// Serializes the data for save operation.
        /// </summary>
        /// <returns></returns>
        protected abstract byte[] Serialize();

        /// <summary>
        /// Deserializes the item from a stream of external data.
        /// </summary>
        /// <param name="data"></param>
        protected abstract void Deserialize(byte[] data);

        /// <summary>
        /// This method is generally called prior to Dispose() even before
        /// any children are removed. It is used to remove event handlers etc.
        /// </summary>
        private void UnregisterEvents()
        {
            IDBRecord2 rc = this.DbRecord;
            if (rc == null)
                return;

            DBRecordEvents2 events = rc.Events;
            if (events == null)
                return;

            // A new delegate instance removes the old one, because delegates compare equal when
            // they have the same target and method.
            events.Locked -= new DBRecordEvents2.DbRecordLockEventHandler(this.OnRecordLocked);
            events.Unlocked -= new DBRecordEvents2.DbRecordLockEventHandler(this.OnRecordUnlocked);
            events.DataChanged -= new DBRecordEvents2.DbRecordDataChangedEventHandler(this.OnDataChanged);
        }

        /// <summary>
        /// A lock event occurred at the record location.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="lockOwner"></param>
        private void OnRecordLocked(object sender, UserInformation lockOwner)
        {
            LockedEventHandler eventHandler = this.eventLocked;
            if (eventHandler == null)
                return;
            eventHandler(this, lockOwner);
        }

        /// <summary>
        /// An Unlocked event occurred at the record location.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="oldOwner"></param>
        private void OnRecordUnlocked(object sender, UserInformation oldOwner)
        {
            LockedEventHandler eventHandler = this.eventUnlocked;
            if (eventHandler == null)
                return;
            eventHandler(this, oldOwner);
        }

        /// <summary>
        /// Another user has overwritten the data we have locked.
        /// </summary>
        /// <param name="sender"></param>
        private void OnDataChanged(object sender, UserInformation sourceUser, string dataItemId, string projectId)
        {

            // This check only works because eventTransfer is set on the same call path:
            // notifications the record raises synchronously inside TriggerDataChangedEvent() are
            // dropped, while those arriving after it returns are forwarded.
            if (this.eventTransfer)
                return; // Do not forward events caused by TriggerDataChangedEvent().

            RecordChangedEventHandler eventHandler = this.eventRecordChanged;

            if (eventHandler == null)
                return;

            eventHandler(this, sourceUser, dataItemId, projectId);
        }

        /// <summary>
        /// With this method we unlock the database if we hold an exclusive lock.
        /// </summary>
        private void UnlockExclusive()
        {
            if (!this.holdsLock)
                return;

            // An exception may occur if another flush or refresh occurred
            // meanwhile and destroyed our lock!
            IDBRecord2 record = this.DbRecord;
            // Unlock is only attempted when the record still reports a lock, because another flush
            // or refresh may already have released it.
            if (record != null && record.IsLocked)
            {
                try
                {
                    record.Unlock();
                }
                catch { } // Do nothing, we called unlock that's all we can do here.
            }
            // This is cleared unconditionally, so a failed or skipped unlock is never retried.
            this.holdsLock = false;
        }
    }
}
