// Stand-in for the FDT 2 common components: a DTM user interface shown as a modal dialog.

namespace Fdt.Dtm.Ui
{
    public interface IDtmUiFunctionModal : IDtmUiControlFunction
    {
    }
}
