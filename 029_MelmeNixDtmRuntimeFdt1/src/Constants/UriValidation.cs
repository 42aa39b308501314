/*
 * Namespace URIs of FDT 1.2 DTM, catalogue and device type information. Only three distinct values
 * occur: Fdt10 and Fdt10Dtm are equal, and Fdt1Device, Fdt1Xdr and Fdt1iconPath all share the data
 * types schema.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Namespaces of the FDT 1.2 DTM and device type information.</summary>
    internal static class UriValidation
    {
        internal const string Fdt10 = "x-schema:DTMInformationSchema.xml";
        internal const string Fdt10Dtm = "x-schema:DTMInformationSchema.xml";
        internal const string Fdt10Catalogue = "x-schema:FDTCatalogueSchema.xml";
        internal const string Fdt1Device = "x-schema:FDTDataTypesSchema.xml";
        internal const string Fdt1Xdr = "x-schema:FDTDataTypesSchema.xml";
        internal const string Fdt1iconPath = "x-schema:FDTDataTypesSchema.xml";
    }
}
