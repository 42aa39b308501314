// Stand-in for the FDT 2 common components: the functions a DTM offers.

namespace Fdt.Dtm.Functions
{
    public interface IFunction
    {
        event FunctionsChangedEventHandler FunctionsChanged;
        FunctionInfo FunctionInfo { get; }
    }
}
