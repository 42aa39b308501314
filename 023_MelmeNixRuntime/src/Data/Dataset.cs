/*
 * Wraps a DTM's instance data record so that every change goes through a transaction.
 * StartTransaction locks the record unless it is already locked, then unlocks the in-memory subset
 * dictionary and any bulk data for edits. Adds, removes and subset edits are reported to one
 * shared changes watcher. CommitTransaction takes the watcher's changes, writes them to the record
 * through Submit, adds the bulk data changes and raises the events. CloseTransaction either
 * commits or discards by reloading from the record, and in every case ends the transaction and
 * releases a record lock this instance took.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Frame.Storage;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Data;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime.Data
{
    /// <summary>
    /// The persistent (instance) data of a DTM in its DTM record: data subsets by key. Changes are made in a
    /// transaction; closing it with commit writes them to the record.
    /// </summary>
    internal sealed class Dataset : IDataset, IDisposable
    {
        private readonly IDTMInstanceData instanceDataRecord;
        private readonly UserInformation userInformation;
        private readonly DataAccessModeEnum accessMode;
        /// <summary>
        /// Shared by the instance data dictionary and every subset it creates; it collects the keys
        /// touched since the last commit or discard.
        /// </summary>
        private readonly SubsetDictionaryChangesWatcher changesWatcher = new SubsetDictionaryChangesWatcher();
        private readonly DataSubsetDictionary instanceData;
        /// <summary>
        /// True only when StartTransaction took the record lock itself; a record that was already
        /// locked is used without taking ownership, so CloseTransaction leaves it locked.
        /// </summary>
        private bool holdsRecordLock;
        /// <summary>
        /// Stays null until BulkData is first read.
        /// </summary>
        private BulkDataDictionary bulkData;

        public Dataset(IDTMInstanceData instanceDataRecord, string persistenceTag, UserInformation userInformation, DataAccessModeEnum accessMode)
        {
            this.instanceDataRecord = instanceDataRecord;
            this.userInformation = userInformation;
            this.accessMode = accessMode;
            PersistenceTag = persistenceTag;
            // The dictionary reads the record's existing subsets here, so they can be read before
            // any transaction starts.
            instanceData = new DataSubsetDictionary(instanceDataRecord, changesWatcher);
        }

        /// <summary>Raised when a transaction wrote changes.</summary>
        public event EventHandler DataChangedInternal;

        public event TransactionStartedEventHandler TransactionStarted;

        public event TransactionCommittedEventHandler TransactionCommitted;

        public event TransactionClosedEventHandler TransactionClosed;

        public string PersistenceTag { get; private set; }

        public Guid FormatId
        {
            get { return instanceDataRecord.FormatId; }
            set { instanceDataRecord.FormatId = value; }
        }

        public IDataSubsetDictionary InstanceData
        {
            get { return instanceData; }
        }

        /// <summary>
        /// Bulk data of the DTM: data subsets kept as files (in a folder of the temporary path named after the
        /// persistence tag), written when a transaction commits.
        /// </summary>
        public IDataSubsetDictionary BulkData
        {
            get
            {
                if (bulkData == null)
                {
                    // An empty or null tag gives the folder ...\MelmeNix\BulkData\Default under
                    // the temporary path; a tag "X" gives ...\MelmeNix\BulkData\X.
                    string folder = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "MelmeNix", "BulkData",
                        string.IsNullOrEmpty(PersistenceTag) ? "Default" : PersistenceTag);
                    bulkData = new BulkDataDictionary(folder);
                    // A dictionary created while a transaction is open starts out locked, so it
                    // accepts changes right away.
                    bulkData.OnDatasetLocked(HasActiveTransaction);
                }

                return bulkData;
            }
        }

        public bool HasActiveTransaction { get; private set; }

        /// <summary>Locks the data set for changes; AlreadyLocked when a transaction is open already.</summary>
        public LockResult StartTransaction()
        {
            // A second call during an open transaction returns AlreadyLocked and does nothing
            // else.
            if (HasActiveTransaction)
            {
                return LockResult.AlreadyLocked;
            }

            if (accessMode == DataAccessModeEnum.ReadOnly)
            {
                throw new InvalidDataAccessModeException(this, "The data set is opened read only.");
            }

            if (!instanceDataRecord.IsLocked)
            {
                UserInformation lockedBy;
                // On failure nothing has changed yet, so the data set stays outside a transaction;
                // the lock holder passed back in lockedBy is not used.
                if (!instanceDataRecord.Lock(userInformation, out lockedBy))
                {
                    return LockResult.Failed;
                }

                holdsRecordLock = true;
            }

            // The flags are set before TransactionStarted is raised, so handlers already see an
            // open transaction and can change subsets.
            HasActiveTransaction = true;
            instanceData.SetLocked(true);
            changesWatcher.SetDatasetLocked(true);
            // Only bulk data that already exists is told here; bulk data created later reads
            // HasActiveTransaction in the getter.
            bulkData?.OnDatasetLocked(true);
            TransactionStarted?.Invoke();
            return LockResult.Locked;
        }

        /// <summary>Writes the changes made so far; the transaction stays open.</summary>
        public void CommitTransaction()
        {
            if (!HasActiveTransaction)
            {
                throw new InvalidOperationException("No transaction of the data set is open.");
            }

            // Reading the changes clears them, so a second commit in the same transaction writes
            // only what changed after the first.
            FdtList<DataSubsetInfo> changes = changesWatcher.GetChangesAndClear(SubsetDictionary.InstanceData);
            instanceData.Submit(changes);
            if (bulkData != null)
            {
                // Bulk data changes join the same list, so one TransactionCommitted call reports
                // both kinds.
                changes.AddRange(bulkData.SubmitChanges());
            }

            // A commit with nothing changed, for example right after StartTransaction, raises no
            // events.
            if (changes.Count > 0)
            {
                TransactionCommitted?.Invoke(changes);
                DataChangedInternal?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>Ends the transaction: writes the changes (commitData) or drops them; unlocks the data set.</summary>
        public void CloseTransaction(bool commitData)
        {
            if (!HasActiveTransaction)
            {
                // Calling this with no open transaction does nothing, which is why Dispose can run
                // when no transaction is open.
                return;
            }

            try
            {
                if (commitData)
                {
                    CommitTransaction();
                }
                else
                {
                    changesWatcher.GetChangesAndClear(SubsetDictionary.InstanceData);
                    // Reloading builds new subset objects from the record, so subsets added in the
                    // transaction are dropped and subset objects handed out earlier are no longer
                    // in the dictionary.
                    instanceData.Reload();
                }
            }
            finally
            {
                // This runs even when the commit throws, so the transaction ends and the record
                // lock is released in both cases.
                HasActiveTransaction = false;
                instanceData.SetLocked(false);
                changesWatcher.SetDatasetLocked(false);
                bulkData?.OnDatasetLocked(false);
                if (holdsRecordLock)
                {
                    instanceDataRecord.Unlock();
                    holdsRecordLock = false;
                }

                TransactionClosed?.Invoke();
            }
        }

        public void Dispose()
        {
            // Any changes not yet committed are discarded.
            CloseTransaction(false);
        }

        /// <summary>The data subsets of the record; new and removed subsets reach the record on commit.</summary>
        private sealed class DataSubsetDictionary : IDataSubsetDictionary, MelmeNix.DtmRuntime.Data.IDatasetLockReceiver
        {
            private readonly IDTMInstanceData record;
            private readonly ISubsetChangesWatcher watcher;
            /// <summary>
            /// Subsets added in a transaction have no record of their own until Submit attaches
            /// one.
            /// </summary>
            private readonly Dictionary<string, DataSubset> subsets = new Dictionary<string, DataSubset>();
            private bool isLocked;

            public DataSubsetDictionary(IDTMInstanceData record, ISubsetChangesWatcher watcher)
            {
                this.record = record;
                this.watcher = watcher;
                Reload();
            }

            public IDataSubset this[string key]
            {
                // A missing key throws KeyNotFoundException; use TryGetValue to probe.
                get { return subsets[key]; }
            }

            public IDataSubset Add(string key, byte[] data)
            {
                return Add(key, data, null);
            }

            public IDataSubset Add(string key, byte[] data, string descriptor)
            {
                EnsureLocked();
                if (subsets.ContainsKey(key))
                {
                    // For example, calling Add("a", ...) twice in one transaction fails on the
                    // second call.
                    throw new ArgumentException("A data subset with the key exists already: " + key, "key");
                }

                var subset = new DataSubset(key, descriptor, data, watcher);
                // The new subset takes the dictionary's current lock state, so it can be edited at
                // once.
                subset.OnDatasetLocked(isLocked);
                subsets.Add(key, subset);
                watcher.SubsetAdded(key);
                return subset;
            }

            public bool Remove(string key)
            {
                EnsureLocked();
                // A missing key returns false and is not reported to the watcher.
                if (!subsets.Remove(key))
                {
                    return false;
                }

                watcher.SubsetRemoved(key);
                return true;
            }

            public void Clear()
            {
                // The keys are copied first because Remove changes the dictionary during the loop;
                // on an empty dictionary nothing is removed, so no lock check runs and no
                // exception is thrown.
                foreach (string key in subsets.Keys.ToList())
                {
                    Remove(key);
                }
            }

            public bool ContainsKey(string key)
            {
                return subsets.ContainsKey(key);
            }

            public bool TryGetValue(string key, out IDataSubset value)
            {
                DataSubset subset;
                bool found = subsets.TryGetValue(key, out subset);
                value = subset;
                return found;
            }

            public IEnumerator<KeyValuePair<string, IDataSubset>> GetEnumerator()
            {
                // Enumerates a copy, so subsets added or removed during the loop do not break it.
                return subsets.Select(s => new KeyValuePair<string, IDataSubset>(s.Key, s.Value)).ToList().GetEnumerator();
            }

            IEnumerator IEnumerable.GetEnumerator()
            {
                return GetEnumerator();
            }

            /// <summary>The version runtimes lock the dictionary themselves while they import a DTM's data.</summary>
            public void OnDatasetLocked(bool isLocked)
            {
                SetLocked(isLocked);
            }

            internal void SetLocked(bool locked)
            {
                isLocked = locked;
                // The lock state is passed to every subset, so subset edits follow the transaction
                // too.
                foreach (var subset in subsets.Values)
                {
                    subset.OnDatasetLocked(locked);
                }
            }

            internal void Submit(IEnumerable<DataSubsetInfo> changes)
            {
                foreach (var change in changes)
                {
                    switch (change.ModificationAction)
                    {
                        // An added subset gets a new record under its key before its data is saved
                        // into it.
                        case DataSubsetModificationAction.Added:
                            var added = subsets[change.Key];
                            added.AttachDatabaseRecord(record.AddRecord(change.Key));
                            added.SaveData();
                            break;
                        case DataSubsetModificationAction.Changed:
                            subsets[change.Key].SaveData();
                            break;
                        case DataSubsetModificationAction.Deleted:
                            // Only the record is removed; the subset is already gone from the
                            // dictionary since Remove.
                            record.RemoveRecord(change.Key);
                            break;
                    }
                }
            }

            /// <summary>Drops the changes: reads the subsets of the record again.</summary>
            internal void Reload()
            {
                // The record is read in index order; if two records share a key, the later one
                // replaces the earlier.
                subsets.Clear();
                for (int i = 0; i < record.Count(); i++)
                {
                    IDTMInstanceDataRecord subsetRecord = record[i];
                    subsets[subsetRecord.Key] = new DataSubset(subsetRecord, watcher);
                }
            }

            private void EnsureLocked()
            {
                // Add, Remove and Clear on a non-empty dictionary all need an open transaction, or
                // a version runtime's own lock through OnDatasetLocked.
                if (!isLocked)
                {
                    throw new global::Fdt.Frame.Storage.FdtLockDatasetException("The data set is changed outside a transaction.");
                }
            }
        }
    }
}
