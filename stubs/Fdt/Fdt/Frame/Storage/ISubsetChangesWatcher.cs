// Stand-in for the FDT 2 common components: records which data subsets changed.
using System;

namespace Fdt.Frame.Storage
{
    public interface ISubsetChangesWatcher
    {
    }
}
