namespace MelmeNix.DtmRuntime.Fdt3
{
    internal class TypeInfoProviderFdt3
    {
    }
}
