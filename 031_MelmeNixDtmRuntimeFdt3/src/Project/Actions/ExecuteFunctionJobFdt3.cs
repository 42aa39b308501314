namespace MelmeNix.DtmRuntime.Fdt3.Project.Actions
{
    internal class ExecuteFunctionJobFdt3
    {
    }
}
