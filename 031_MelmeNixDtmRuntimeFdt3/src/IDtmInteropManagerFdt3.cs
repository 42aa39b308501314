namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmInteropManagerFdt3
    {
    }
}
