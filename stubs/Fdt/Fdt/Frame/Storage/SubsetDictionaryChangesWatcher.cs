// Stand-in for the FDT 2 common components: collects the changes of a data subset dictionary.
using System;

namespace Fdt.Frame.Storage
{
    public class SubsetDictionaryChangesWatcher : ISubsetChangesWatcher
    {
    }
}
