// Stand-in for the FDT 3 common components: an FDT 3 DTM in an import/export topology.
namespace Fdt.Frame.ImportExport
{
    public class Fdt3DtmNode
    {
    }
}
