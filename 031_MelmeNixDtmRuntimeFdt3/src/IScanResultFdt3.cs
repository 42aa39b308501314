namespace MelmeNix.DtmRuntime.Fdt3
{
    public interface IScanResultFdt3
    {
    }
}
