/*
 * Adapts a wrapped dataset object to IDataset. FormatId and the transaction calls forward straight
 * to the wrapped dataset. InstanceData and BulkData are each wrapped in a
 * Fdt3DataSubsetDictionaryAdapter on first read, and that result is cached in a Lazy field. Two
 * private helpers raise the before-open and before-close transaction notifications through
 * optional delegate fields.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    using System;

    using Fdt.Frame.Storage;

    /// <summary>
    /// Implements IDataset.
    /// </summary>
    internal partial class Fdt3DatasetAdapter : IDataset
    {
        /// <summary>
        /// Stays null until InstanceData is first read; from then on the same Lazy serves every
        /// read.
        /// </summary>
        private Lazy<IDataSubsetDictionary> _instanceData;
        private Lazy<IDataSubsetDictionary> _bulkData;

        public Guid FormatId
        {
            get
            {
                return _fdt3Dataset.FormatId;
            }

            set
            {
                _fdt3Dataset.FormatId = value;
            }
        }

        public IDataSubsetDictionary InstanceData
        {
            get
            {
                // If _fdt3Dataset.InstanceData is null on the first read, the Lazy caches null, so
                // later reads return null even if the wrapped dataset gains instance data
                // afterwards.
                _instanceData ??= new Lazy<IDataSubsetDictionary>(delegate
                {
                    if(_fdt3Dataset.InstanceData is not null)
                    {
                        return new Fdt3DataSubsetDictionaryAdapter(_fdt3Dataset.InstanceData);
                    }
                    return null;
                });

                return _instanceData.Value;
            }
        }

        public IDataSubsetDictionary BulkData
        {
            get
            {
                // Uses BulkDataCreate as the factory, which follows the same null rule as the
                // InstanceData delegate.
                _bulkData ??= new Lazy<IDataSubsetDictionary>(delegate
                {
                    return BulkDataCreate();
                });

                return _bulkData.Value;
            }
        }

        /// <summary>
        /// Invokes _beforeTransactionOpened when a delegate is set; with none set the call does
        /// nothing.
        /// </summary>
        private void OnBeforeTransactionOpened()
        {
            if (_beforeTransactionOpened is not null)
                _beforeTransactionOpened();
        }

        private void OnBeforeTransactionClosed()
        {
            if (_beforeTransactionClosed is not null)
                _beforeTransactionClosed();
        }

        public void CommitTransaction()
        {
            _fdt3Dataset.CommitTransaction();
        }

        /// <summary>
        /// The commit flag is passed through unchanged, and the wrapped dataset decides what
        /// closing does with it.
        /// </summary>
        public void CloseTransaction(bool commit)
        {
            _fdt3Dataset.CloseTransaction(commit);
        }

        /// <summary>
        /// Builds a new adapter on every call, without the caching that the InstanceData property
        /// adds.
        /// </summary>
        private IDataSubsetDictionary InstanceDataCreate()
        {
            if (_fdt3Dataset.InstanceData is not null)
            {
                return new Fdt3DataSubsetDictionaryAdapter(_fdt3Dataset.InstanceData);
            }
            return null;
        }

        private IDataSubsetDictionary BulkDataCreate()
        {
            if (_fdt3Dataset.BulkData is not null)
            {
                return new Fdt3DataSubsetDictionaryAdapter(_fdt3Dataset.BulkData);
            }
            return null;
        }
    }
}
