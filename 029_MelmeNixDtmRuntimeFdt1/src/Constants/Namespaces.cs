/*
 * Prefix and namespace pairs for XPath over FDT 1.2 function and DTM information documents;
 * FdtTnsUrl has no prefix of its own here.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Prefixes and namespaces of the FDT 1.2 function and DTM information documents.</summary>
    internal static class Namespaces
    {
        internal const string FdtApplicationNsPrefix = "ns";
        internal const string FdtApplicationUrl = "x-schema:DTMFunctionsSchema.xml";
        internal const string FdtTnsUrl = "x-schema:DTMInformationSchema.xml";
        internal const string FdtConfigurationNsPrefix = "fdt";
        internal const string FdtConfigurationUrl = "x-schema:FDTDataTypesSchema.xml";
        /// <summary>
        /// Pairs with FdtOfflineUrl, the application id schema.
        /// </summary>
        internal const string FdtOfflineNsPrefix = "appId";
        internal const string FdtOfflineUrl = "x-schema:FDTApplicationIdSchema.xml";
    }
}
