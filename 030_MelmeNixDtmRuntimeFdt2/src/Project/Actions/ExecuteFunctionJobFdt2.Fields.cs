using Fdt;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Actions
{
    /// <summary>
    /// The fields of the job that this repository's half of the class does not declare: the function's arguments,
    /// the caller's completion callback and the function's result.
    /// </summary>
    internal partial class ExecuteFunctionJobFdt2
    {
        private FdtList<FunctionArgument> _args;

        private FunctionFinishedHandler _asyncCallback;

        private FunctionResult _functionResult;
    }
}
