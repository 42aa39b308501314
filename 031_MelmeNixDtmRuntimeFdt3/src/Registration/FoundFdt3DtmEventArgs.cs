namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    internal class FoundFdt3DtmEventArgs
    {
    }
}
