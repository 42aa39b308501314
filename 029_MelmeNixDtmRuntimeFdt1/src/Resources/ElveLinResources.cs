namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (ElveLinResources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class ElveLinResources
    {
        internal static string InvalidOperationExceptionCannotSetDtmObject => nameof(InvalidOperationExceptionCannotSetDtmObject);
    }
}
