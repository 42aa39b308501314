using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Namespace of the parameter document of an FDT 1.2 DTM.</summary>
    internal static class BusParameterFdt1
    {
        internal static string GetNamespace(FDTVersion fdtVersion)
        {
            return "x-schema:DTMParameterSchema.xml";
        }
    }
}
