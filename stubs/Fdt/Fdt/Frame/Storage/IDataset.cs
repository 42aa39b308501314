// Stand-in for the FDT 2 common components: the persistent data of a DTM instance.
using System;

namespace Fdt.Frame.Storage
{
    public interface IDataset
    {
    }
}
