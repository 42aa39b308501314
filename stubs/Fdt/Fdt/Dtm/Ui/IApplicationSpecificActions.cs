// Stand-in for the FDT 2 common components: actions a DTM user interface offers to the frame's menus.

namespace Fdt.Dtm.Ui
{
    public interface IApplicationSpecificActions
    {
        event ApplicationSpecificActionHandler ApplicationSpecificActionItemSetChanged;
        FdtList<ApplicationSpecificActionItem> ApplicationSpecificActionItemSet { get; }
        void InvokeApplicationSpecificAction(int actionId);
    }
}
