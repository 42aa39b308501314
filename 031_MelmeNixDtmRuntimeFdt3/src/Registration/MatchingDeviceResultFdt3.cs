namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    internal class MatchingDeviceResultFdt3
    {
    }
}
