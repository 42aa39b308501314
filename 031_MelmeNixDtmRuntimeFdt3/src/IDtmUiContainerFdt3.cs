namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmUiContainerFdt3
    {
    }
}
