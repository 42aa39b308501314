// Stand-in for the FDT 2 common components: raised when a data transaction is committed.
using Fdt.Frame.Storage;

namespace Fdt
{
    public delegate void TransactionCommittedEventHandler(FdtList<DataSubsetInfo> subsetsChanged);
}
