/*
 * Presents a data-subset dictionary through the Fdt.Interfaces shape. Lookups and adds wrap the
 * inner subset in a new DataSubsetAdapter, while Remove, Clear and ContainsKey forward unchanged
 * and return the inner results.
 */
using System.Collections.Generic;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DataSubsetDictionaryAdapter :  IEnumerable<KeyValuePair<string, Fdt.Frame.Storage.IDataSubset>>, Fdt.Frame.Storage.IDataSubsetDictionary
    {
        /// <summary>
        /// Each indexer call builds a new adapter, so two lookups of the same key give different
        /// wrapper instances over the same inner subset.
        /// </summary>
        public Fdt.Frame.Storage.IDataSubset this[string key] => new DataSubsetAdapter(adaptedInterface[key]);

        public Fdt.Frame.Storage.IDataSubset Add(string key, byte[] data)
        {
            return new DataSubsetAdapter(adaptedInterface.Add(key, data));
        }

        /// <summary>
        /// The descriptor is stored together with the data by the inner dictionary.
        /// </summary>
        public Fdt.Frame.Storage.IDataSubset Add(string key, byte[] data, string descriptor)
        {
            return new DataSubsetAdapter(adaptedInterface.Add(key, data, descriptor));
        }

        public bool Remove(string key)
        {
            return adaptedInterface.Remove(key);
        }

        public void Clear()
        {
            adaptedInterface.Clear();
        }

        public bool ContainsKey(string key)
        {
            return adaptedInterface.ContainsKey(key);
        }

        /// <summary>
        /// The non-generic enumerator delegates to the typed GetEnumerator defined in this class's
        /// other part.
        /// </summary>
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
