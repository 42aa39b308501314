// Stand-in for the FDT 2 common components: state of the parameter summary of a DTM user interface.

namespace Fdt.Dtm.Ui
{
    public enum ParametersSummaryState
    {
        Unchanged,
        Changed,
        Invalid
    }
}
