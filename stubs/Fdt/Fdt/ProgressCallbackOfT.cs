// Stand-in for the FDT 2 common components: callback that reports progress of a long operation with partial results.
namespace Fdt
{
    public delegate void ProgressCallback<T>(ProgressInfo<T> progress, object asyncState);
}
