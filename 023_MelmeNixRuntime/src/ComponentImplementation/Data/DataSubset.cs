/*
 * Holds one data subset backed by an IDTMInstanceDataRecord: a key, a descriptor and bytes that
 * are read from the record on demand and cached. Writes need the lock flag delivered through
 * OnDatasetLocked and are reported to the change watcher by key. WriteData compares the new bytes
 * with the current ones and reports a change only when they differ. SaveData copies the descriptor
 * and bytes into the record.
 */
using System;
using Fdt.Frame.Storage;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime.ComponentImplementation.Data
{
    internal class DataSubset : IDataSubset, IDatasetLockReceiver
    {
        private readonly ISubsetChangesWatcher _changesWatcher;
        private byte[] _data;
        private IDTMInstanceDataRecord _projectDataRecord;
        private bool _isLocked;
        private string _descriptor;
        private string _key;
        private readonly object _monitor = new object();

        public DataSubset(string Key, string descriptor, byte[] data, ISubsetChangesWatcher changesWatcher)
        {
            _changesWatcher = changesWatcher;
            _SetKeyField(Key);
            _descriptor = descriptor;
            _data = data;
        }

        public DataSubset(IDTMInstanceDataRecord projectDataRecord, ISubsetChangesWatcher changesWatcher)
        {
            _projectDataRecord = projectDataRecord;
            _changesWatcher = changesWatcher;
            // Key and descriptor are copied from the record at construction; the bytes are not
            // read until needed.
            _SetKeyField(_projectDataRecord.Key);
            _descriptor = _projectDataRecord.Descriptor;
        }

        public string Key => _key;

        private void _SetKeyField(string Key)
        {
            _key = Key;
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
                if (_data == null && _projectDataRecord != null)
                    _data = _projectDataRecord.ReadData();
                return _data;
            }
        }

        public void WriteData(byte[] value)
        {
            // Null is rejected before the lock check, so a null write throws ArgumentNullException
            // even while unlocked.
            if (value == null)
            {
                throw new ArgumentNullException("value");
            }

            lock (_monitor)
            {
                _EnsureIsLocked();

                // The record's bytes are loaded first so the comparison sees the stored data.
                // Example: writing the same bytes the record holds returns early and reports
                // nothing.
                if (_data == null && _projectDataRecord != null)
                    _data = _projectDataRecord.ReadData();

                if (Utility.ByteArrayEquals(_data, value))
                {
                    return;
                }
                _data = value;
                _changesWatcher.SubsetDataChanged(Key);
            }
        }

        /// <summary>
        /// Later ReadData and WriteData calls load from this record only while no bytes are cached.
        /// </summary>
        public void AttachDatabaseRecord(IDTMInstanceDataRecord projectDataRecord)
        {
            _projectDataRecord = projectDataRecord;
        }

        /// <summary>
        /// Requires a record, set by the record constructor or by AttachDatabaseRecord.
        /// </summary>
        public void SaveData()
        {
            lock (_monitor)
            {
                _projectDataRecord.Descriptor = Descriptor;
                _projectDataRecord.WriteData(_data);
            }
        }

        public void OnDatasetLocked(bool isLocked)
        {
            lock (_monitor)
            {
                _isLocked = isLocked;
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
