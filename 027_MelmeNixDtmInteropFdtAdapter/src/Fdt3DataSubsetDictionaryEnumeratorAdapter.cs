/*
 * Enumerates data subsets by delegating Dispose, MoveNext and Reset to m_fdt3DictionaryEnumerator.
 */
using System.Collections.Generic;
using Fdt.Frame.Storage;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    public partial class Fdt3DataSubsetDictionaryEnumeratorAdapter : IEnumerator<KeyValuePair<string, IDataSubset>>
    {
        public void Dispose()
        {
            m_fdt3DictionaryEnumerator.Dispose();
        }

        public bool MoveNext()
        {
            return m_fdt3DictionaryEnumerator.MoveNext();
        }

        public void Reset()
        {
            m_fdt3DictionaryEnumerator.Reset();
        }

        /// <summary>
        /// The non-generic Current returns the typed Current, so the KeyValuePair struct is boxed
        /// on each read.
        /// </summary>
        object System.Collections.IEnumerator.Current
        {
            get { return Current; }
        }
    }
}
