namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Namespace of the FDT 1.2 DTM type information.</summary>
    internal static class DTMTypeInformation
    {
        internal const string FDTNamespace = "x-schema:DTMInformationSchema.xml";
    }
}
