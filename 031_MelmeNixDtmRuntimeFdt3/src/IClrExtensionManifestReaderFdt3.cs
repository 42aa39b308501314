namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IClrExtensionManifestReaderFdt3
    {
    }
}
