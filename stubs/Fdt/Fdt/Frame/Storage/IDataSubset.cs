// Stand-in for the FDT 2 common components: a keyed piece of DTM instance data.
using System;

namespace Fdt.Frame.Storage
{
    public interface IDataSubset
    {
    }
}
