namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmContainerManagerFdt3
    {
    }
}
