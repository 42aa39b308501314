// Stand-in for the FDT 3 common components: outcome of cancelling a web user interface request.
namespace Fdt.Fits
{
    public enum FdtFitsCancelResult
    {
        Ok,
        Failed
    }
}
