// Stand-in for the FDT 2 common components: raised when the parameter summary state changes.

namespace Fdt.Dtm.Ui
{
    public delegate void ParametersSummaryStateChangedHandler(ParametersSummaryState newSummaryState);
}
