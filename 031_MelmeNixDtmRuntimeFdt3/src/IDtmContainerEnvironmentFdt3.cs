namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmContainerEnvironmentFdt3
    {
    }
}
