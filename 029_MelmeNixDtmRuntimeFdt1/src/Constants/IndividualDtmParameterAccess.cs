namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Parameter path of the whole FDT 1.2 parameter document.</summary>
    internal static class IndividualDtmParameterAccess
    {
        internal const string DtmParameterXmlSchemaPath = "";
    }
}
