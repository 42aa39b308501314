namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmInteropFactoryFdt3
    {
    }
}
