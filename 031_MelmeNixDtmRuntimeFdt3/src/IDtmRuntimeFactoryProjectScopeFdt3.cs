namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmRuntimeFactoryProjectScopeFdt3
    {
    }
}
