// Stand-in for the FDT 2 common components: callback that reports progress of a long operation.
namespace Fdt
{
    public delegate void ProgressCallback(ProgressInfo progress, object asyncState);
}
