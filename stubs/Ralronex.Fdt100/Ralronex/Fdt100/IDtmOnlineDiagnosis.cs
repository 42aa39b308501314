// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmOnlineDiagnosis.
namespace Ralronex.Fdt100
{
    public interface IDtmOnlineDiagnosis
    {
        string GetDeviceStatus();
    }
}
