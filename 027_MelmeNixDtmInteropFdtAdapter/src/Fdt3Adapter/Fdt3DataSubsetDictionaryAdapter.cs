/*
 * Presents qo as an IDataSubsetDictionary whose entries are Fdt3DataSubsetAdapter wrappers. The
 * indexer and both Add overloads wrap the subset qo returns in a new adapter on every call, so
 * repeated lookups of one key give distinct wrapper objects. Remove, Clear and ContainsKey pass
 * straight to qo.
 */
using Fdt.Frame.Storage;
using System.Collections;
using System.Collections.Generic;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3DataSubsetDictionaryAdapter : IEnumerable<KeyValuePair<string, IDataSubset>>, IEnumerable, Fdt.Frame.Storage.IDataSubsetDictionary
    {
        public IDataSubset this[string key]
        {
            // There is no missing-key check here. Whatever qo[key] does for an absent key reaches
            // the caller.
            get { return new Fdt3DataSubsetAdapter(qo[key]); }
        }

        public IDataSubset Add(string key, byte[] descriptor)
        {
            return new Fdt3DataSubsetAdapter(qo.Add(key, descriptor));
        }

        public IDataSubset Add(string key, byte[] descriptor, string altKey)
        {
            return new Fdt3DataSubsetAdapter(qo.Add(key, descriptor, altKey));
        }

        public bool Remove(string key)
        {
            return qo.Remove(key);
        }

        public void Clear()
        {
            qo.Clear();
        }

        public bool ContainsKey(string key)
        {
            return qo.ContainsKey(key);
        }

        /// <summary>
        /// The non-generic enumerator defers to the generic GetEnumerator, so both forms enumerate
        /// the same entries.
        /// </summary>
        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
