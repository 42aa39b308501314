using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Namespace of the type information of an FDT 1.2 device type: the DTM description's, in which the catalog keeps it.</summary>
    internal static class DeviceTypeFdt1
    {
        internal static string GetNamespace(FDTVersion fdtVersion)
        {
            return "http://www.fdt-jip.org/dtmDescription/1.2";
        }
    }
}
