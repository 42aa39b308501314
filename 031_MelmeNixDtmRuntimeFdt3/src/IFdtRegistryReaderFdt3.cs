namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IFdtRegistryReaderFdt3
    {
    }
}
