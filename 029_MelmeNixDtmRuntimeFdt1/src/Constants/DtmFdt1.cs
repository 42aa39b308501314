using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Namespace of the type information of an FDT 1.2 block type manager (gateway category).</summary>
    internal static class DtmFdt1
    {
        internal static string GetNamespace(FDTVersion fdtVersion)
        {
            return "x-schema:BtmDataTypesSchema.xml";
        }
    }
}
