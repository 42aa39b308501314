using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// The proxy of an FDT 3 DTM the runtime hands to its callers (as the FDT 2 runtime's IFDT2DTMProxy).
    /// </summary>
    public interface IFdt3DtmProxy : IDTMProxy
    {
        /// <summary>The status the device reports (null: the DTM has no online operations).</summary>
        Fdt.Dtm.DeviceStatus DeviceStatus { get; }
    }
}
