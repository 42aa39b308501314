namespace MelmeNix.DtmRuntime.Fdt3
{
    public interface IDtmInstallerFdt3
    {
    }
}
