namespace MelmeNix.DtmRuntime.Fdt3
{
    public interface IStaticFunctionProxyFdt3
    {
    }
}
