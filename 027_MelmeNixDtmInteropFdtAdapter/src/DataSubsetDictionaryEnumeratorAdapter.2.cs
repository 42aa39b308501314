/*
 * Wraps an enumerator of string-keyed data subsets and forwards moving, resetting and disposing to
 * it. Each current value is converted on access into a DataSubsetAdapter.
 */
using System.Collections;
using System.Collections.Generic;
using Fdt.Frame.Storage;
using MelmeNix.DtmInterop.AdapterLib;
using MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    internal partial class DataSubsetDictionaryEnumeratorAdapter : IEnumerator<KeyValuePair<string, IDataSubset>>
    {
        public void Dispose()
        {
            _fdt3ApiEnumerator.Dispose();
        }

        public bool MoveNext()
        {
            return _fdt3ApiEnumerator.MoveNext();
        }

        public void Reset()
        {
            _fdt3ApiEnumerator.Reset();
        }

        public KeyValuePair<string, IDataSubset> Current
        {
            get
            {
                // A new DataSubsetAdapter is built on every read of Current, so two reads at the
                // same position return two distinct wrapper objects over the same underlying
                // subset.
                return new KeyValuePair<string, IDataSubset>(_fdt3ApiEnumerator.Current.Key, new DataSubsetAdapter(_fdt3ApiEnumerator.Current.Value));
            }
        }

        object IEnumerator.Current => Current;

    }
}
