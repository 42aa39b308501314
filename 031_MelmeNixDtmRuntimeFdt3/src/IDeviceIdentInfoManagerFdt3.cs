namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDeviceIdentInfoManagerFdt3
    {
    }
}
