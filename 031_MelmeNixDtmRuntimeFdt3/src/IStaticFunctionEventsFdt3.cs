namespace MelmeNix.DtmRuntime.Fdt3
{
    public interface IStaticFunctionEventsFdt3
    {
    }
}
