namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmContainerFdt3
    {
    }
}
