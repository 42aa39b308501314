// Stand-in for the FDT 2 common components: converts FDT 1.2 scan XML into FDT 2 data types.
using System;

namespace Fdt.Transformers
{
    public class FdtScanSchemaTransformer2
    {
    }
}
