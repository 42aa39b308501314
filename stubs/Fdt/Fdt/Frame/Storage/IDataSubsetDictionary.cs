// Stand-in for the FDT 2 common components: the data subsets of a data set, by key.
using System;

namespace Fdt.Frame.Storage
{
    public interface IDataSubsetDictionary
    {
    }
}
