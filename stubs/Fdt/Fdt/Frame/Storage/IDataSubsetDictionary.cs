// Stand-in for the FDT 2 common components: the data subsets of a data set, by key.
using System.Collections.Generic;

namespace Fdt.Frame.Storage
{
    public interface IDataSubsetDictionary : IEnumerable<KeyValuePair<string, IDataSubset>>
    {
        IDataSubset this[string key] { get; }

        IDataSubset Add(string key, byte[] data);

        IDataSubset Add(string key, byte[] data, string descriptor);

        bool Remove(string key);

        void Clear();

        bool ContainsKey(string key);

        bool TryGetValue(string key, out IDataSubset value);
    }
}
