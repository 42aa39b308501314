// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmHardwareIdentification.
namespace Ralronex.Fdt100
{
    public interface IDtmHardwareIdentification
    {
        bool ScanHardwareRequest(string invokeId, string protocolId);
        bool CancelAction(string invokeId);
    }
}
