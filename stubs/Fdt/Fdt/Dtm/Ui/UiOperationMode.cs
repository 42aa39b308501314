// Stand-in for the FDT 2 common components: how a DTM user interface is operated.

namespace Fdt.Dtm.Ui
{
    public enum UiOperationMode
    {
        Modeless,
        Modal
    }
}
