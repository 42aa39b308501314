namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Namespace of the bus information part of an FDT 1.2 DTM's parameter document.</summary>
    internal static class Fdt1BusInformation
    {
        internal const string NamespaceFdt1BusInformation = "x-schema:DTMParameterSchema.xml";
    }
}
