// Stand-in for the FDT 2 common components: raised when a data transaction starts.

namespace Fdt
{
    public delegate void TransactionStartedEventHandler();
}
