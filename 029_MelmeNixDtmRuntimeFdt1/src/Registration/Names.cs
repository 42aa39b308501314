/*
 * Holds, as compile-time string constants, the XPath steps and attribute names used to read a DTM
 * information document. A step with a prefix names an element in the namespace bound to that
 * prefix. In XPath 1.0, a step without a prefix matches only a name in no namespace. Several
 * constants are two others joined by a slash, or hold the same text, so a change to one must be
 * carried to its partners.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    /// <summary>
    /// Element paths and attribute names of a DTM's information document as <see cref="DtmCatalogBuilderFdt1"/> reads it.
    /// The paths use the prefixes the builder registers (<see cref="FdtTags"/>): fdt1 for the FDT 1.2 description,
    /// fdt2 for the FDT 1.3 data types, fdt13 for FDT 1.3.1 module DTMs.
    /// </summary>
    internal static class Names
    {
        // document and DTM level
        internal const string DtmInformation = "fdt1:FDT";
        /// <summary>
        /// Differs from DtmInformation only in its prefix, as Fdt13DtmInfo and Fdt13DeviceType
        /// differ from FdtDtmInfo and DeviceType, so the same lookup is aimed at either description
        /// by choosing the constant.
        /// </summary>
        internal const string Fdt13DtmInformation = "fdt13:FDT";
        internal const string FdtDtmInfo = "fdt1:DtmInfo/fdt1:DtmSchemaPaths";
        internal const string Fdt13DtmInfo = "fdt13:DtmInfo/fdt13:DtmSchemaPaths";
        internal const string SchemaName = "busCategory";
        /// <summary>
        /// The leading .// matches a VersionInformation element at any depth below the context
        /// node, while DeviceModelName steps only into a direct, unprefixed VersionInformation
        /// child and then its name child.
        /// </summary>
        internal const string DtmInfo = ".//fdt1:VersionInformation";
        internal const string Manufacturer = "vendor";
        internal const string ModelName = "name";
        internal const string DeviceModelName = "VersionInformation/name";
        internal const string VersionNumber = "version";
        internal const string DateOfIssue = "date";
        internal const string ValueUnknown = "unknown";
        internal const string DeviceType = ".//fdt1:DtmDeviceTypes/fdt1:DtmDeviceType";
        internal const string Fdt13DeviceType = ".//fdt13:DtmDeviceTypes/fdt13:DtmDeviceType";

        // device type
        internal const string DeviceTypeId = "dtmDevTypeID";
        internal const string DeviceTypeIdVersion = "dtmDevTypeIDVersion";
        internal const string DeviceClassification = "classificationId";
        internal const string ManufacturerIdentnumber = "manufacturerId";
        internal const string DeviceFamily = "deviceTypeId";
        internal const string DeviceFamilyNumber = "subDeviceType";
        internal const string DeviceIdentImage = "fdt1:DeviceIcon";
        internal const string Fdt2DeviceIdentImage = "fdt2:DeviceIcon";
        /// <summary>
        /// Name has the same text as ModelName, and Href the same as Fdt2Path, yet each is its own
        /// constant, so editing one leaves its twin unchanged.
        /// </summary>
        internal const string Name = "name";
        internal const string Href = "path";
        internal const string Fdt2Path = "path";
        internal const string SupportedLanguages = "fdt1:SupportedLanguages";
        internal const string SupportedLanguageItems = "fdt1:LanguageId";
        internal const string LanguageId = "languageId";
        /// <summary>
        /// Equals SupportedLanguageItems, a slash and LanguageId: fdt1:LanguageId + / + languageId.
        /// </summary>
        internal const string Language = "fdt1:LanguageId/languageId";

        // protocols
        internal const string DeviceProtocolFeatures = "fdt1:BusCategories";
        internal const string SupportedProtocolNames = "fdt1:BusCategory";
        internal const string CommunicationCategory = "busCategory";
        internal const string LocalizedCommCategory = "busCategoryName";
        internal const string SupportedProtocolInfos = "fdt1:CommunicationTypeEntry";
        /// <summary>
        /// Likewise SupportedProtocolInfos, a slash and SupportLevel; SchemaName and
        /// CommunicationCategory above share the text busCategory.
        /// </summary>
        internal const string SupportedProtocolInfo = "fdt1:CommunicationTypeEntry/communicationType";
        internal const string SupportLevel = "communicationType";

        // data set formats
        internal const string DataSetFormat = "fdt1:DataSetFormats/fdt1:Current";
        internal const string DataSupportedDataSets = "fdt1:DataSetFormats/fdt1:Supported";
        /// <summary>
        /// DataSupportedDataSets, a slash and FormatId; DataSetFormat differs from
        /// DataSupportedDataSets only in its last step, Current instead of Supported.
        /// </summary>
        internal const string SupportedDataSetFormat = "fdt1:DataSetFormats/fdt1:Supported/dataSetID";
        internal const string FormatId = "dataSetID";
        internal const string Description = "description";
    }
}
