/*
 * Callback reporting a finished function's id, success flag and result.
 */
namespace MelmeNix.DtmRuntime.Fdt2.Project.Actions
{
    using Fdt.Dtm.Functions;

    internal delegate void FunctionFinishedHandler(int functionId, bool succeed, FunctionResult result);
}
