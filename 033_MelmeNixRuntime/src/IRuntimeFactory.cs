/*
 * Turns catalog device-type entries into type info providers and identifier strings, and rebuilds
 * providers from bytes together with an FDT major version.
 */
namespace MelmeNix.Runtime
{
    /// <summary>
    /// Factory for type info providers.
    /// </summary>
    public interface IRuntimeFactory
    {
        string BuildDeviceTypeIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry);
        ITypeInfoProvider CreateTypeInfoProvider(IDeviceTypeInfoEntry deviceTypeInfoEntry);
        ITypeInfoProvider DeserializeTypeInfoProvider(byte[] data, int fdtMajorVersion);
    }
}
