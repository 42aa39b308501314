namespace MelmeNix.DtmRuntime.Fdt3
{
    public class DtmSetupInfoFdt3
    {
    }
}
