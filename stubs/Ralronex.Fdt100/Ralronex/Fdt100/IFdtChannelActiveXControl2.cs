// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtChannelActiveXControl2.
namespace Ralronex.Fdt100
{
    public interface IFdtChannelActiveXControl2 : IFdtChannelActiveXControl
    {
        bool Init2(string invokeId, string functionCall, IFdtChannel channel);
    }
}
