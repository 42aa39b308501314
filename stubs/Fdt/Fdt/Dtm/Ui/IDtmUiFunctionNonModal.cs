// Stand-in for the FDT 2 common components: a DTM user interface shown without blocking the frame.

namespace Fdt.Dtm.Ui
{
    public interface IDtmUiFunctionNonModal : IDtmUiControlFunction
    {
        event DataSourceChangedHandler DataSourceChanged;
        event ParametersSummaryStateChangedHandler ParametersSummaryStateChanged;
        event ServiceModeActiveChangedHandler ServiceModeActiveChanged;
        UiOperationMode OperationMode { get; }
        ParametersSummaryState CurrentParameterSummaryState { get; }
        DataSource CurrentDataSource { get; }
        IApplicationSpecificActions CustomActions { get; }
        IStandardActions StandardActions { get; }
    }
}
