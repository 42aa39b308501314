// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtChannelSubTopology.
namespace Ralronex.Fdt100
{
    public interface IFdtChannelSubTopology
    {
        bool ValidateAddChild(string childSystemTag);
        bool ValidateRemoveChild(string childSystemTag);
        void OnAddChild(string childSystemTag);
        void OnRemoveChild(string childSystemTag);
        bool ScanRequest(string invokeId);
    }
}
