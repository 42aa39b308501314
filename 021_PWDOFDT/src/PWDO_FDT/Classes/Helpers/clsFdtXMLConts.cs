/*
 * String constants for FDT XML work: whole XML document templates, the placeholder tokens inside
 * two of them, and element, attribute and path names with namespace prefixes. Path constants
 * starting with x: give the FDT documents' default namespace a prefix, because XPath cannot
 * address a default namespace without one.
 */
namespace PWDO_FDT.Classes.Helpers
{
    using System;

    internal static class clsFdtXmlConts
    {
        public const string CFDT_ENVIRONMENT_INSTANCE = "<?xml version=\"1.0\"?>\n<FDT xmlns=\"x-schema:DTMEnvironmentSchema.xml\" xmlns:fdtvers=\"x-schema:DTMInformationSchema.xml\"\nxmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\" xmlns:fdtappid=\"x-schema:FDTApplicationIdSchema.xml\"\n><FrameVersion>\n<fdtvers:FDTVersion major=\"1\" minor=\"2\" release=\"1\" build=\"0\" />\n</FrameVersion>\n</FDT>";
        /// <summary>
        /// Matches the functionId attribute value in CFDT_FUNCTIONCALL_INSTANCE character for
        /// character.
        /// </summary>
        public const string CFDT_FUNCID_PLACEHOLDER = "$(FUNCID)";
        /// <summary>
        /// The functionId attribute holds the CFDT_FUNCID_PLACEHOLDER token literally, so replacing
        /// that token with a function id gives a call document for that function.
        /// </summary>
        public const string CFDT_FUNCTIONCALL_INSTANCE = "<?xml version=\"1.0\"?>\n<FDT xmlns=\"x-schema:DTMFunctionCallSchema.xml\" xmlns:func=\"x-schema:DTMFunctionsSchema.xml\"\nxmlns:appId=\"x-schema:FDTApplicationIdSchema.xml\" xmlns:ops=\"x-schema:FDTOperationPhaseSchema.xml\"\n><FDTFunctionCall func:functionId=\"$(FUNCID)\"/>\n</FDT>";
        public const string CFDT_SYSTEMGUILABEL_PLACEHOLDER = "$(SYSTEMGUILABEL)";
        /// <summary>
        /// The systemGuiLabel attribute holds the CFDT_SYSTEMGUILABEL_PLACEHOLDER token, which is
        /// replaced the same way.
        /// </summary>
        public const string CFDT_SYSTEMGUILABEL_INSTANCE = "<?xml version=\"1.0\"?>\n<FDT xmlns=\"x-schema:DTMSystemGuiLabelSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\">\n<SystemGuiLabel fdt:systemGuiLabel=\"$(SYSTEMGUILABEL)\"/>\n</FDT>";
        public const string CFDT_VERSIONINFO = "fdt:VersionInformation";
        public const string CFDT_DEVICETYPE = "fdt:DtmDeviceType";
        public const string CFDT_BTM_DEVICETYPE = "btm:BtmBlockType";
        public const string CFDT_DEVICETYPE_INFORMATION = "deviceTypeInformation";
        public const string CFDT_DEVICETYPE_CLASSIFICATION = "classificationId";
        /// <summary>
        /// These four paths go one step below a node that holds fdt:VersionInformation.
        /// </summary>
        public const string CFDT_VERSIONINFO_VENDOR = "fdt:VersionInformation/vendor";
        public const string CFDT_VERSIONINFO_DEVICE = "fdt:VersionInformation/name";
        public const string CFDT_VERSIONINFO_VERSION = "fdt:VersionInformation/version";
        public const string CFDT_VERSIONINFO_DATE = "fdt:VersionInformation/date";
        /// <summary>
        /// DTM and BTM paths come in pairs that differ only in the Dtm and Btm element names.
        /// </summary>
        public const string CFDT_DEVICES = "x:FDT/x:DtmInfo/x:DtmDeviceTypes";
        public const string CFDT_BTM_DEVICES = "x:FDT/x:BtmInfo/x:BtmBlockTypes";
        public const string CFDT_MAIN_INFO = "x:FDT/x:DtmInfo";
        public const string CFDT_BTM_MAIN_INFO = "x:FDT/x:BtmInfo";
        public const string CFDT_FUNCTION = "Function";
        public const string CFDT_FUNCTIONS = "x:FDT/x:Functions";
        public const string CFDT_FUNCTIONNAME = "fdt:name";
        public const string CFDT_APPID = "appId:ApplicationId";
        /// <summary>
        /// Its last step has no prefix, so it matches only a defaultFunctionId element that is in
        /// no namespace.
        /// </summary>
        public const string CFDT_DEFAULTFUNCTION = "x:FDT/defaultFunctionId";
    }
}
