// Stand-in for the FDT 3 common components: a network data item of a DTM.
namespace Fdt.Dtm.Network
{
    public class NetworkDataItem
    {
    }
}
