/*
 * Declares a public interface that has no members.
 */
namespace MelmeNix.DtmRuntime.Fdt3
{
    public interface IClrExtensionManifestReaderFdt3
    {
    }
}
