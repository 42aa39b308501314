using Fdt.Dtm;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Proxy interface of FDT 2 DTM objects.
    /// </summary>
    public interface IFDT2DTMProxy : IDTMProxy
    {
        /// <summary>
        /// The status the device reports; read from the device (the DTM goes online for it).
        /// </summary>
        DeviceStatus DeviceStatus { get; }
    }
}
