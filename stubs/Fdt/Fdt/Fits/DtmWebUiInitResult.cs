// Stand-in for the FDT 3 common components: outcome of the initialization of a web user interface.
namespace Fdt.Fits
{
    public enum DtmWebUiInitResult
    {
        Ok,
        Failed
    }
}
