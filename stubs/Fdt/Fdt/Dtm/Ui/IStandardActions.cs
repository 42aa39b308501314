// Stand-in for the FDT 2 common components: the standard actions (OK, Cancel, Apply, Help) of a DTM user interface.

namespace Fdt.Dtm.Ui
{
    public interface IStandardActions
    {
        event StandardActionHandler StandardActionItemSetChanged;
        FdtList<StandardActionItem> ActionItemSet { get; }
        void InvokeStandardAction(StandardActionId actionId);
    }
}
