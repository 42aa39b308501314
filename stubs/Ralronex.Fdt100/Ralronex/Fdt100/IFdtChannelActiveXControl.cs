// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtChannelActiveXControl.
namespace Ralronex.Fdt100
{
    public interface IFdtChannelActiveXControl
    {
        bool Init(string invokeId, IFdtChannel channel);
        bool PrepareToRelease();
    }
}
