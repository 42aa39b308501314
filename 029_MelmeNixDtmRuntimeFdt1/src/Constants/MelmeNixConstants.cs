/*
 * Prefix and namespace pairs for the FDT 1.2.x channel function and parameter documents.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Prefixes and namespaces of the FDT 1.2.x channel documents.</summary>
    internal static class MelmeNixConstants
    {
        internal const string Fdt2StandardNamespacePrefix = "ns";
        internal const string FdtStandardNamespace = "x-schema:DTMFunctionsSchema.xml";
        internal const string FdtExtensionPrefix = "fdt";
        internal const string FdtV3ChannelFunctionNamespace = "x-schema:DTMChannelFunctionsSchema.xml";
        /// <summary>
        /// Same value as Fdt1Namespaces.FdtNamespace, the data types schema.
        /// </summary>
        internal const string FdtV3ChannelParameterNamespace = "x-schema:FDTDataTypesSchema.xml";
    }
}
