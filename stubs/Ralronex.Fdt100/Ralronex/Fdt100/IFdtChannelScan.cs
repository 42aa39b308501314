// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtChannelScan.
namespace Ralronex.Fdt100
{
    public interface IFdtChannelScan
    {
        bool ScanRequest(string invokeId, string scanRequest);
        bool CancelAction(string invokeId);
    }
}
