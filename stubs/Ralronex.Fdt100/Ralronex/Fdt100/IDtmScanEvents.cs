// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmScanEvents.
namespace Ralronex.Fdt100
{
    public interface IDtmScanEvents
    {
        void OnScanHardwareResponse(string commandId, string response);
        void OnScanResponse(string commandId, string deviceType);
    }
}
