// Stand-in for the FDT common components: an entry of a DTM's channel list.
namespace Fdt.Dtm.Channels
{
    public class ChannelItem
    {
    }
}
