namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Element names of the FDT 1.2 device identification.</summary>
    internal static class ElementNames
    {
        /// <summary>Child element of an identification value whose content is matched as a regular expression.</summary>
        internal const string CustomAttribute = "/*[local-name()='RegularExpression']";
    }
}
