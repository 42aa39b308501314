// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmInformation2.
namespace Ralronex.Fdt100
{
    public interface IDtmInformation2
    {
        string GetDeviceIdentificationInformation(string deviceTypeRequest, string vendorId);
    }
}
