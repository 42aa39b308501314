/*
 * Adapts an external dataset. The format identifier is read and written through. The instance-data
 * and bulk-data dictionaries are wrapped in DataSubsetDictionaryAdapter on first access and then
 * cached. Transaction commit and close are forwarded, and two private helpers invoke the stored
 * transaction callbacks when any are set.
 */
using System;
using Fdt.Frame.Storage;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DatasetAdapter : IDataset
    {
        public Guid FormatId
        {
            get
            {
                return _externalDataset.FormatId;
            }
            set
            {
                _externalDataset.FormatId = value;
            }
        }


        public IDataSubsetDictionary InstanceData
        {
            get
            {
                if (_lazyInstanceData == null)
                {
                    _lazyInstanceData = new Lazy<IDataSubsetDictionary>(() =>
                    {
                        // A null InstanceData on the external dataset is cached as null; later
                        // reads keep returning null even if the external dictionary is created
                        // afterwards.
                        return _externalDataset.InstanceData == null ? 
                            null : new DataSubsetDictionaryAdapter(_externalDataset.InstanceData);
                    });
                }

                return _lazyInstanceData.Value;
            }   
        }

        public IDataSubsetDictionary BulkData
        {
            get
            {
                if (_lazyBulkData == null)
                {
                    _lazyBulkData = new Lazy<IDataSubsetDictionary>(() =>
                    {
                        // BulkData uses the same first-read wrapping, so repeated reads share one
                        // DataSubsetDictionaryAdapter.
                        return _externalDataset.BulkData == null ? null : new DataSubsetDictionaryAdapter(_externalDataset.BulkData);
                    });
                }

                return _lazyBulkData.Value;
            }
        }

        private void OnTransactionCommitted()
        {
            // The null-conditional call makes this a no-op when no committed callback has been
            // stored.
            _transactionCommitted?.Invoke();
        }

        private void OnTransactionClosed()
        {
            // Likewise a no-op when no closed callback is stored.
            _transactionClosed?.Invoke();
        }

        public void CommitTransaction()
        {
            _externalDataset.CommitTransaction();
        }

        public void CloseTransaction(bool cancelPendingChanges)
        {
            // The cancelPendingChanges flag is passed unchanged; how pending changes are discarded
            // is up to the external dataset.
            _externalDataset.CloseTransaction(cancelPendingChanges);
        }
    }
}
