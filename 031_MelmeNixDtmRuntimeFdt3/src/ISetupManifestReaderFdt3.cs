namespace MelmeNix.DtmRuntime.Fdt3
{
    public interface ISetupManifestReaderFdt3
    {
    }
}
