namespace MelmeNix.DtmRuntime.Fdt3
{
    public class CloseJobResultFdt3
    {
    }
}
