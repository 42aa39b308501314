/*
 * Wraps a dataset. FormatId is read and written through, and the transaction calls are forwarded.
 * InstanceData and BulkData are wrapped on first read through a Lazy and cached, with null when
 * the inner dataset has none. The two private handlers raise the matching dispose events for any
 * subscribers.
 */
using System;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DatasetAdapter : Fdt.Frame.Storage.IDataset
    {
        public Guid FormatId
        {
            get
            {
                return adaptedInterface.FormatId;
            }
            set
            {
                adaptedInterface.FormatId = value;
            }
        }

        public Fdt.Frame.Storage.IDataSubsetDictionary InstanceData
        {
            get
            {
                // The Lazy is created once, and the first wrapper or null is returned on every
                // later read.
                if (_instanceData == null)
                {
                    _instanceData = new Lazy<Fdt.Frame.Storage.IDataSubsetDictionary>(() =>
                    {
                        if (adaptedInterface.InstanceData != null)
                            return new DataSubsetDictionaryAdapter(adaptedInterface.InstanceData);
                        return null;
                    });
                }

                return _instanceData.Value;
            }
        }

        public Fdt.Frame.Storage.IDataSubsetDictionary BulkData
        {
            get
            {
                if (_bulkData == null)
                {
                    // This Lazy uses the named GetBulkData factory, which follows the same null
                    // rule as the InstanceData lambda.
                    _bulkData = new Lazy<Fdt.Frame.Storage.IDataSubsetDictionary>(GetBulkData);
                }

                return _bulkData.Value;
            }
        }

        /// <summary>
        /// Raises DisposeInstanceData only when it has subscribers. With none, the call does
        /// nothing.
        /// </summary>
        private void InstanceDataDispouse_Invoked()
        {
            if (DisposeInstanceData != null)
                DisposeInstanceData();
        }

        /// <summary>
        /// Raises DisposeBulkData only when it has subscribers.
        /// </summary>
        private void BulkDataDispouse_Invoked()
        {
            if (DisposeBulkData != null)
                DisposeBulkData();
        }

        public void CommitTransaction()
        {
            adaptedInterface.CommitTransaction();
        }

        /// <summary>
        /// The commit flag is passed unchanged, so the inner dataset decides what committing or
        /// discarding means.
        /// </summary>
        public void CloseTransaction(bool commit)
        {
            adaptedInterface.CloseTransaction(commit);
        }

        /// <summary>
        /// Returns null when the inner dataset has no bulk data. Lazy then caches that null.
        /// </summary>
        private Fdt.Frame.Storage.IDataSubsetDictionary GetBulkData()
        {
            if (adaptedInterface.BulkData != null)
                return new DataSubsetDictionaryAdapter(adaptedInterface.BulkData);
            return null;
        }
    }
}
