// Stand-in for the FDT 2 common components: raised when the set of application specific actions changes.

namespace Fdt.Dtm.Ui
{
    public delegate void ApplicationSpecificActionHandler(FdtList<ApplicationSpecificActionItem> newActionItemSet);
}
