namespace MelmeNix.DtmRuntime.Fdt3
{
    public interface IFdt3DtmProxy
    {
    }
}
