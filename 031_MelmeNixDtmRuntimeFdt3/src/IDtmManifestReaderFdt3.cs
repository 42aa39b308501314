namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmManifestReaderFdt3
    {
    }
}
