// Stand-in for the FDT 2 common components: raised when the set of standard actions changes.

namespace Fdt.Dtm.Ui
{
    public delegate void StandardActionHandler(FdtList<StandardActionItem> newActionItemSet);
}
