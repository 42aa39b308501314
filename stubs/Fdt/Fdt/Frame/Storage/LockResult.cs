// Stand-in for the FDT 2 common components: outcome of starting a dataset transaction.

namespace Fdt.Frame.Storage
{
    public enum LockResult
    {
        Locked,
        AlreadyLocked,
        Failed
    }
}
