/*
 * Holds one bulk data subset: a key, a descriptor and a byte payload that may live only in memory
 * or in an attached SubsetFile. Data from a file is read on the first ReadData and cached.
 * Descriptor changes and WriteData need the lock flag set by OnDatasetLocked, and they report the
 * key to the change watcher. Save, called by the dictionary while submitting, writes the
 * descriptor and data to the attached file.
 */
using Fdt.Frame.Storage;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.ComponentImplementation.Data
{
    internal class BulkDataSubset : IDataSubset
    {
        private readonly ISubsetChangesWatcher _changesWatcher;
        private string _descriptor;
        private byte[] _data;
        private bool _isLocked;
        private SubsetFile _subsetFile;
        private string _key;
        private readonly object _monitor = new object();

        public BulkDataSubset(string key, string descriptor, byte[] data, ISubsetChangesWatcher changesWatcher)
        {
            _SetKeyField(key);
            _descriptor = descriptor;
            _data = data;
            _changesWatcher = changesWatcher;
        }

        public BulkDataSubset(SubsetFile subsetFile, ISubsetChangesWatcher changesWatcher)
        {
            _subsetFile = subsetFile;
            _changesWatcher = changesWatcher;
            _SetKeyField(_subsetFile.Key);
            _descriptor = _subsetFile.Descriptor;
        }

        public string Key => _key;

        private void _SetKeyField(string key)
        {
            _key = key;
        }

        public string Descriptor
        {
            get { return _descriptor; }
            set
            {
                // Setting the same descriptor returns before the lock check and reports no change.
                if (value == _descriptor)
                {
                    return;
                }
                _EnsureIsLocked();
                lock (_monitor)
                {
                    _descriptor = value;
                    _changesWatcher.SubsetDataChanged(Key);
                }
            }
        }

        public byte[] ReadData()
        {
            lock (_monitor)
            {
                // Loads from the file only while nothing is cached; after that the cached array is
                // returned, including bytes set by WriteData.
                if (_data == null && _subsetFile != null)
                {
                    _data = _subsetFile.LoadData();
                }
                return _data;
            }
        }

        /// <summary>
        /// Each call reports a change, even when the bytes are identical to the current ones.
        /// </summary>
        public void WriteData(byte[] value)
        {
            _EnsureIsLocked();
            lock (_monitor)
            {
                _data = value;
                _changesWatcher.SubsetDataChanged(Key);
            }
        }

        public void OnDatasetLocked(bool isLocked)
        {
            lock (_monitor)
            {
                _isLocked = isLocked;
            }
        }

        public void AttachSubsetFile(SubsetFile subsetFile)
        {
            lock (_monitor)
            {
                _subsetFile = subsetFile;
            }
        }

        /// <summary>
        /// Needs an attached SubsetFile; a subset created from bytes gets one in
        /// BulkDataDictionary.SubmitChanges before this call.
        /// </summary>
        public void Save()
        {
            lock (_monitor)
            {
                _subsetFile.Descriptor = Descriptor;
                _subsetFile.SaveData(_data);
            }
        }

        private void _EnsureIsLocked()
        {
            lock (_monitor)
            {
                if (!_isLocked)
                {
                    throw new FdtLockDatasetException(RuntimeFrameResources.ApplicationExceptionParentIDatasetHasNotBeenLocked);
                }
            }
        }
    }
}
