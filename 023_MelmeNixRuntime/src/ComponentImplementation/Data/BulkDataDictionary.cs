/*
 * Keeps a folder's bulk data subsets in memory by key and writes them back to files on request.
 * The constructor reads a JSON index of SubsetFile records from the folder and wraps each in a
 * BulkDataSubset that loads its bytes only when read. Add, Remove and Clear need the dataset to be
 * locked through OnDatasetLocked, and they only record the change with the shared
 * SubsetDictionaryChangesWatcher. SubmitChanges then takes those changes, saves or deletes the
 * files and rewrites the index.
 */
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Json;
using Fdt;
using Fdt.Frame.Storage;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.ComponentImplementation.Data
{
    internal class BulkDataDictionary : IDataSubsetDictionary, IEnumerable<KeyValuePair<string, IDataSubset>>
    {
        /// <summary>
        /// Subsets by key as callers see them, including ones added or removed since the last
        /// submit.
        /// </summary>
        private readonly Dictionary<string, IDataSubset> _subsetFiles;
        private readonly string _folder;
        private readonly object _monitor = new object();
        private readonly SubsetDictionaryChangesWatcher _changesWatcher;
        /// <summary>
        /// Persisted file records by key, which is the content of the JSON index; it changes only
        /// at load and in SubmitChanges.
        /// </summary>
        private readonly Dictionary<string, SubsetFile> _subsetKeyToFile;
        /// <summary>
        /// Set only through OnDatasetLocked; Add, Remove and Clear throw FdtLockDatasetException
        /// while it is false.
        /// </summary>
        private bool _isLocked;

        public BulkDataDictionary(string folder)
        {
            _folder = folder;
            _subsetFiles = new Dictionary<string, IDataSubset>();
            _subsetKeyToFile = new Dictionary<string, SubsetFile>();
            _changesWatcher = new SubsetDictionaryChangesWatcher();

            _ReadSubsetFilesInfo();

            // Each indexed file becomes a subset that shares the same watcher, so SubmitChanges
            // sees its later edits.
            foreach (var subsetFile in _subsetKeyToFile.Values)
            {
                _subsetFiles.Add(subsetFile.Key, new BulkDataSubset(subsetFile, _changesWatcher));
            }
        }

        public IEnumerator<KeyValuePair<string, IDataSubset>> GetEnumerator()
        {
            lock (_monitor)
            {
                return _subsetFiles.GetEnumerator();
            }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            lock (_monitor)
            {
                return GetEnumerator();
            }
        }

        public IDataSubset Add(string key, byte[] data)
        {
            return Add(key, data, string.Empty);
        }

        /// <summary>
        /// A duplicate key makes Dictionary.Add throw ArgumentException before the watcher hears of
        /// the key. When SubsetAdded returns true, the SubsetFile already registered under the key
        /// is attached, so that key must be present in _subsetKeyToFile, or the lookup throws
        /// KeyNotFoundException.
        /// </summary>
        public IDataSubset Add(string key, byte[] data, string descriptor)
        {
            _EnsureIsLocked();
            lock (_monitor)
            {
                var newSubset = new BulkDataSubset(key, descriptor, data, _changesWatcher);
                _subsetFiles.Add(key, newSubset);
                bool wasAdded = _changesWatcher.SubsetAdded(key);
                if (wasAdded)
                {
                    SubsetFile subsetInfo = _subsetKeyToFile[key];
                    newSubset.AttachSubsetFile(subsetInfo);
                }
                return (IDataSubset)newSubset;
            }
        }

        /// <summary>
        /// An unknown key returns false without telling the watcher.
        /// </summary>
        public bool Remove(string key)
        {
            _EnsureIsLocked();
            lock (_monitor)
            {
                if (!_subsetFiles.ContainsKey(key))
                    return false;

                _subsetFiles.Remove(key);
                _changesWatcher.SubsetRemoved(key);
                return true;
            }
        }

        public void Clear()
        {
            _EnsureIsLocked();
            lock (_monitor)
            {
                Dictionary<string, IDataSubset>.KeyCollection keys = _subsetFiles.Keys;
                // Loops over a copied key list because Remove changes the dictionary; Remove takes
                // _monitor again, which the reentrant lock permits.
                foreach (string key in new List<string>(keys))
                {
                    Remove(key);
                    _changesWatcher.SubsetRemoved(key);
                }
            }
        }

        public bool ContainsKey(string key)
        {
            lock (_monitor)
            {
                return _subsetFiles.ContainsKey(key);
            }
        }

        public bool TryGetValue(string key, out IDataSubset value)
        {
            lock (_monitor)
            {
                bool found = _subsetFiles.TryGetValue(key, out value);
                return found;
            }
        }

        public IDataSubset this[string key]
        {
            get
            {
                lock (_monitor)
                {
                    return this._subsetFiles[key];
                }
            }
        }

        /// <summary>
        /// Pushes the lock state to the watcher and to every subset; the cast holds because only
        /// BulkDataSubset instances are ever stored in _subsetFiles.
        /// </summary>
        public void OnDatasetLocked(bool isLocked)
        {
            lock (_monitor)
            {
                _isLocked = isLocked;
                _changesWatcher.SetDatasetLocked(_isLocked);
                foreach (BulkDataSubset dataSubsetInfo in _subsetFiles.Values)
                {
                    dataSubsetInfo.OnDatasetLocked(_isLocked);
                }
            }
        }

        public FdtList<DataSubsetInfo> SubmitChanges()
        {
            // The watcher hands over and clears the pending changes for the bulk data project;
            // each change is then applied to disk in order.
            FdtList<DataSubsetInfo> changes = _changesWatcher.GetChangesAndClear(SubsetDictionary.BulkDataProject);

            lock (_monitor)
            {
                foreach (DataSubsetInfo change in (List<DataSubsetInfo>)changes)
                {
                    switch (change.ModificationAction)
                    {
                        case DataSubsetModificationAction.Changed:
                            {
                                // Changed: rewrites the descriptor and data of the subset's
                                // attached file.
                                BulkDataSubset subset = (BulkDataSubset)_subsetFiles[change.Key];
                                subset.Save();
                                break;
                            }
                        case DataSubsetModificationAction.Added:
                            {
                                // Added: creates the SubsetFile for the new key in the folder,
                                // saves into it and registers it in the index map; Dictionary.Add
                                // throws if the key is already registered.
                                BulkDataSubset subset = (BulkDataSubset)_subsetFiles[change.Key];
                                SubsetFile newSubsetFile = new SubsetFile(change.Key, _folder);
                                subset.AttachSubsetFile(newSubsetFile);
                                subset.Save();
                                _subsetKeyToFile.Add(change.Key, newSubsetFile);
                                break;
                            }
                        case DataSubsetModificationAction.Deleted:
                            {
                                // Deleted: deletes the file and its index entry; the key has to be
                                // in the index map, or the indexer throws.
                                SubsetFile subsetFile = _subsetKeyToFile[change.Key];
                                subsetFile.Delete();
                                _subsetKeyToFile.Remove(change.Key);
                                break;
                            }
                    }
                }

                // The index is rewritten once, after all changes have been applied.
                _WriteSubsetFilesInfo();
            }
            return changes;
        }

        /// <summary>
        /// A missing index file leaves the dictionary empty, and an index that fails with
        /// SerializationException is ignored the same way. Each record is given the folder through
        /// InitializeDataFolder before it is registered by key; a duplicate key in the file makes
        /// Dictionary.Add throw.
        /// </summary>
        private void _ReadSubsetFilesInfo()
        {
            string fileName = Path.Combine(_folder, SubsetFile.FileName);
            if (!File.Exists(fileName))
                return;

            using (FileStream fileStream = new FileStream(fileName, FileMode.Open))
            {
                DataContractJsonSerializer dataContractJsonSerializer = new DataContractJsonSerializer(typeof(List<SubsetFile>));
                List<SubsetFile> deviceNodeAssignments;
                try
                {
                     deviceNodeAssignments = (List<SubsetFile>)dataContractJsonSerializer.ReadObject(fileStream);
                }
                catch (SerializationException)
                {
                    return;
                }

                foreach (SubsetFile deviceNodeAssignment in deviceNodeAssignments)
                {
                    deviceNodeAssignment.InitializeDataFolder(_folder);
                    _subsetKeyToFile.Add(deviceNodeAssignment.Key, deviceNodeAssignment);
                }
            }
        }

        /// <summary>
        /// A missing folder is not created when there is nothing to index. Otherwise the whole map
        /// is written as JSON, and FileMode.Create replaces any earlier index.
        /// </summary>
        private void _WriteSubsetFilesInfo()
        {
            if (!Directory.Exists(_folder))
            {
                if (_subsetKeyToFile.Count == 0)
                    return;

                Directory.CreateDirectory(_folder);
            }
            string path = Path.Combine(_folder, SubsetFile.FileName);
            using (FileStream fileStream = new FileStream(path, FileMode.Create))
            {
                List<SubsetFile> value = new List<SubsetFile>(_subsetKeyToFile.Values);
                DataContractJsonSerializer dataContractJsonSerializer = new DataContractJsonSerializer(typeof(List<SubsetFile>));
                dataContractJsonSerializer.WriteObject(fileStream, value);
            }
        }

        private void _EnsureIsLocked()
        {
            if (!_isLocked)
            {
                throw new global::Fdt.Frame.Storage.FdtLockDatasetException(RuntimeFrameResources.ApplicationExceptionParentIDatasetHasNotBeenLocked);
            }
        }
    }
}
