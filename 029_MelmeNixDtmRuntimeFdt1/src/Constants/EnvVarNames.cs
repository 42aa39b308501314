/*
 * XPath selectors of add entries under appSettings/debug in the configuration document, each
 * picking one entry by its key attribute.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Settings of the catalog update's test helper.</summary>
    internal static class EnvVarNames
    {
        internal const string MelmeNix_Enable_Dtm_Catalog_Test_Helper = "configuration/appSettings/debug/add[@key = \"EnableDtmCatalogTestHelper\"]";
        internal const string MelmeNix_Dtm_Catalog_Test_Helper_Path = "configuration/appSettings/debug/add[@key = \"DtmCatalogTestHelperPath\"]";
        internal const string MelmeNix_Dtm_Catalog_Test_Helper_Directory_Name = "configuration/appSettings/debug/add[@key = \"DtmCatalogTestHelperDirectoryName\"]";
    }
}
