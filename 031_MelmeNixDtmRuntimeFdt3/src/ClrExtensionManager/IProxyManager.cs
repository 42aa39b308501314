namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager
{
    internal interface IProxyManager
    {
    }
}
