// Stand-in for the FDT 2 common components: raised when a data transaction is closed.

namespace Fdt
{
    public delegate void TransactionClosedEventHandler();
}
