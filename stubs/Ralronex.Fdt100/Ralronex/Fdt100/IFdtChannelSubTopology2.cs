// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtChannelSubTopology2.
namespace Ralronex.Fdt100
{
    public interface IFdtChannelSubTopology2 : IFdtChannelSubTopology
    {
        string SetChildrenAdresses(string childrenAddresses);
    }
}
