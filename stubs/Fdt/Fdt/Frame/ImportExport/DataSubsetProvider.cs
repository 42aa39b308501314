// Stand-in for the FDT 2 common components: hands exported data subsets to an import.
using System;

namespace Fdt.Frame.ImportExport
{
    public class DataSubsetProvider
    {
    }
}
