namespace MelmeNix.DtmRuntime.Fdt3
{
    public class DtmInstallerOptionsFdt3
    {
    }
}
