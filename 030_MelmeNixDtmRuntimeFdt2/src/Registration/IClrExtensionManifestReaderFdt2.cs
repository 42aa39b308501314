/*
 * Declares a source that supplies the CLR extension manifests as a read-only collection.
 */
using System.Collections.ObjectModel;
using Fdt.ClrExtension;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    internal interface IClrExtensionManifestReaderFdt2
    {
        ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests();
    }
}
