using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Namespace of the type information of an FDT 1.2 device type.</summary>
    internal static class DeviceTypeFdt1
    {
        internal static string GetNamespace(FDTVersion fdtVersion)
        {
            return "x-schema:FDTDataTypesSchema.xml";
        }
    }
}
