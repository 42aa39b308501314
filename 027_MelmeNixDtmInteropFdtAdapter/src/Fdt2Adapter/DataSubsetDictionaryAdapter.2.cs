/*
 * Wraps an external dictionary of data subsets keyed by string. Lookups and both Add overloads
 * return new DataSubsetAdapter instances. Remove, Clear and ContainsKey pass straight through with
 * their results.
 */
using System.Collections;
using System.Collections.Generic;
using Fdt.Frame.Storage;
using IDataSubset = Fdt.Frame.Storage.IDataSubset;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DataSubsetDictionaryAdapter : IEnumerable<KeyValuePair<string, IDataSubset>>, IDataSubsetDictionary
    {

        public IDataSubset this[string key]
        {
            get
            {
                // Each indexer read creates a fresh wrapper, so two reads of the same key never
                // return the same reference. A missing key behaves however the external indexer
                // handles it.
                return new DataSubsetAdapter(_externalDataSubsetDictionary[key]);
            }
        }


        public IDataSubset Add(string subsetKey, byte[] data)
        {
            // The subset returned by the external Add is wrapped, so callers receive the adapter
            // type and not the external subset.
            return new DataSubsetAdapter(_externalDataSubsetDictionary.Add(subsetKey, data));
        }

        public IDataSubset Add(string subsetKey, byte[] data, string descriptor)
        {
            return new DataSubsetAdapter(_externalDataSubsetDictionary.Add(subsetKey, data, descriptor));
        }

        public bool Remove(string subsetKey)
        {
            return _externalDataSubsetDictionary.Remove(subsetKey);
        }

        public void Clear()
        {
            _externalDataSubsetDictionary.Clear();
        }

        public bool ContainsKey(string subsetKey)
        {
            return _externalDataSubsetDictionary.ContainsKey(subsetKey);
        }

        /// <summary>
        /// The non-generic enumerator delegates to this class's generic GetEnumerator, so both
        /// enumeration paths go through a single implementation.
        /// </summary>
        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
