/*
 * Enumerates a data-subset dictionary by forwarding MoveNext, Reset and Dispose to an inner
 * enumerator. Each inner value is wrapped in a DataSubsetAdapter so callers see Fdt.Interfaces
 * data subsets.
 */
using System.Collections.Generic;
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    internal partial class DataSubsetDictionaryEnumeratorAdapter : IEnumerator<KeyValuePair<string, Fdt.Frame.Storage.IDataSubset>>
    {
        public void Dispose()
        {
            adaptedInterface.Dispose();
        }

        public bool MoveNext()
        {
            return adaptedInterface.MoveNext();
        }

        public void Reset()
        {
            adaptedInterface.Reset();
        }

        /// <summary>
        /// Each read of Current builds a new pair and a new adapter, and reads the inner Current
        /// twice. The key passes through unchanged.
        /// </summary>
        public KeyValuePair<string, Fdt.Frame.Storage.IDataSubset> Current => new KeyValuePair<string, Fdt.Frame.Storage.IDataSubset>(adaptedInterface.Current.Key, new Fdt2Adapter.DataSubsetAdapter(adaptedInterface.Current.Value));

        /// <summary>
        /// The non-generic Current returns the same pair, boxed.
        /// </summary>
        object System.Collections.IEnumerator.Current => Current;
    }
}
