// Stand-in for the FDT 3 common components: outcome of closing a web user interface.
namespace Fdt.Fits
{
    public enum DtmWebUiCloseResult
    {
        Ok,
        Failed
    }
}
