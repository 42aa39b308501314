namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides all XML namespaces and strings used in DTM.
    /// </summary>
    public static class DtmXmlNames
    {
        /// <summary>
        /// XML version tag.
        /// </summary>
        public const string VersionHeader = @"<?xml version=""1.0""?>";

        /// <summary>
        /// URI of XML DTM info namespace.
        /// </summary>
        public const string NamespaceDTMInfoList = "x-schema:DTMInfoListSchema.xml";

        /// <summary>
        /// URI of XML BTM info namespace.
        /// </summary>
        public const string NamespaceBTMInfoList = "x-schema:BtmInfoListSchema.xml";

        /// <summary>
        /// URI of XML DTM information namespace.
        /// </summary>
        public const string NamespaceDTMInformation = "x-schema:DTMInformationSchema.xml";

        /// <summary>
        /// URI of XML BTM information namespace.
        /// </summary>
        public const string NamespaceBTMInformation = "x-schema:BtmInformationSchema.xml";

        /// <summary>
        /// URI of XML DTM init namespace.
        /// </summary>
        public const string NamespaceDTMInit = "x-schema:DTMInitSchema.xml";

        /// <summary>
        /// URI of XML BTM init namespace.
        /// </summary>
        public const string NamespaceBTMInit = "x-schema:BtmInitSchema.xml";

        /// <summary>
        /// URI of XML DTM type request namespace.
        /// </summary>
        public const string NamespaceTypeRequest = "x-schema:TypeRequestSchema.xml";

        /// <summary>
        /// URI of XML DTM parameter namespace.
        /// </summary>
        public const string NamespaceDTMParameter = "x-schema:DTMParameterSchema.xml";

        /// <summary>
        /// URI of XML BTM parameter namespace.
        /// </summary>
        public const string NamespaceBTMParameter = "x-schema:BtmParameterSchema.xml";

        /// <summary>
        /// URI of XML DTM protocol namespace.
        /// </summary>
        public const string NamespaceDTMProtocols = "x-schema:DTMProtocolsSchema.xml";

        /// <summary>
        /// URI of XML DTM functions namespace.
        /// </summary>
        public const string NamespaceDTMFunctions = "x-schema:DTMFunctionsSchema.xml";

        /// <summary>
        /// URI of XML DTM function call namespace.
        /// </summary>
        public const string NamespaceDTMFunctionCall = "x-schema:DTMFunctionCallSchema.xml";

        /// <summary>
        /// URI of XML DTM state namespace.
        /// </summary>
        public const string NamespaceDTMState = "x-schema:DTMStateSchema.xml";

        /// <summary>
        /// URI of XML System Tag list namespace.
        /// </summary>
        public const string NamespaceDTMSystemTagList = "x-schema:DTMSystemTagListSchema.xml";

        /// <summary>
        /// URI of XML DTM channel functions namespace.
        /// </summary>
        public const string NamespaceDTMChannelFunctions = "x-schema:DTMChannelFunctionsSchema.xml";

        /// <summary>
        /// URI of XML DTM documentation namespace.
        /// </summary>
        public const string NamespaceDTMDocument = "x-schema:DTMDocumentationSchema.xml";

        /// <summary>
        /// URI of XML DTM device status namespace.
        /// </summary>
        public const string NamespaceDTMDeviceStatusSchema = "x-schema:DTMDeviceStatusSchema.xml";

        /// <summary>
        /// URI of XML System DTM label namespace.
        /// </summary>
        public const string NamespaceDTMSystemGuiLabel = "x-schema:DTMSystemGuiLabelSchema.xml";

        /// <summary>
        /// URI of XML DTM Item list namespace.
        /// </summary>
        public const string NamespaceDTMItemList = "x-schema:DTMItemListSchema.xml";

        /// <summary>
        /// URI of XML DTM Environment namespace.
        /// </summary>
        public const string NamespaceDTMEnvironment = "x-schema:DTMEnvironmentSchema.xml";

        /// <summary>
        /// URI of XML DTM audit trail namespace.
        /// </summary>
        public const string NamespaceDtmAuditTrail = "x-schema:DTMAuditTrailSchema.xml";

        /// <summary>
        /// URI of XML DTM topology scan request namespace.
        /// </summary>
        public const string NamespaceTopologyScanRequest = @"x-schema:FDTTopologyScanRequestSchema.xml";

        /// <summary>
        /// URI of XML DTM FDTApplicationID namespace.
        /// </summary>
        public const string NamespaceFDTApplicationID = @"x-schema:FDTApplicationIdSchema.xml";

        /// <summary>
        /// URI of XML DTM FDTDataTypes namespace.
        /// </summary>
        public const string NamespaceFDTDataTypes = @"x-schema:FDTDataTypesSchema.xml";

        /// <summary>
        /// URI of XML BTM FDTDataTypes namespace.
        /// </summary>
        public const string NamespaceBTMDataTypes = @"x-schema:BtmDataTypesSchema.xml";

        /// <summary>
        /// URI of XML for FDTUserInformation namespace
        /// </summary>
        public const string NamespaceFDTUserInformation = @"x-schema:FDTUserInformationSchema.xml";

        /// <summary>
        /// URI of XML for operation phase namespace
        /// </summary>
        public const string NamespaceFDTOperationPhase = @"x-schema:FDTOperationPhaseSchema.xml";

        /// <summary>
        /// URI of XML for User message namespace
        /// </summary>
        public const string NamespaceFDTUserMessage = @"x-schema:FDTUserMessageSchema.xml";

        /// <summary>
        /// URI of XML Topology Import/Export schema
        /// </summary>
        public const string NamespaceFDTTopologyImportExport = @"x-schema:FDTTopologyImportExportSchema.xml";

        /// <summary>
        /// URI of XML DTM DeviceTypeIdent schema
        /// </summary>
        public const string NamespaceDTMDeviceTypeIdent = @"x-schema:DTMDeviceTypeIdentSchema.xml";

        /// <summary>
        /// URI of XML DTM Ident schema
        /// </summary>
        public const string NamespaceDTMIdent = @"x-schema:DTMIdentSchema.xml";

        /// <summary>
        /// URI of XML DTM ScanIdent namespace.
        /// </summary>
        public const string NamespaceDTMScanIdent = @"x-schema:DTMScanIdentSchema.xml";

        /// <summary>
        /// URI of XML DTM DeviceList schema
        /// </summary>
        public const string NamespaceDTMDeviceList = @"x-schema:DTMDeviceListSchema.xml";


        /// <summary>
        /// URI of XML for CIP data parameters namespace
        /// </summary>
        public const string NamespaceDTMCIPDataTypeSchema = @"x-schema:DTMCIPDataTypeSchema.xml";

        /// <summary>
        /// URI of XML for CIP DTM parameters namespace
        /// </summary>
        public const string NamespaceFDTCIPDTMParameterSchema = @"x-schema:FDTCIPDTMParameterSchema.xml";

        /// <summary>
        /// URI of XML for DTM ProfinetIO parameters namespace
        /// </summary>
        public const string NamespaceFDTProfinetIOParameterSchema = @"x-schema:FDTProfinetIOParameterSchema.xml";

        /// <summary>
        /// URI of XML for DTM FFH1 Communication Parameter
        /// </summary>
        public const string NamespaceFdtFFH1ManagementSchema = @"x-schema:FdtFFH1ManagementSchema.xml";

        /// <summary>
        /// Schema namesapce for DTM FDTCanOpenParameter
        /// </summary>
        public const string NamespaceFdtCanOpenParameterSchema = @"x-schema:FDTCANopenParameterSchema.xml";

        /// <summary>
        /// Schema namespace for DTM ModBus Address.
        /// </summary>
        public const string NamespaceFDTModbusAddressSchema = @"x-schema:FDTModbusAddressSchema.xml";

        /// <summary>
        /// Schema namespace for DTM FDTSercosParameter.
        /// </summary>
        public const string NamespaceFdtSercosParameterSchema = @"x-schema:FDTSERCOSParameterSchema.xml";

        /// <summary>
        /// Common value for unknown vendor.
        /// </summary>
        public const string UnknownVendor = @"unknown";

        /// <summary>
        /// DtmFunctions schema element document.
        /// </summary>
        public const string DtmFunctionsSchemaElementDocument = "Document";

        /// <summary>
        /// DtmFunctions schema element function.
        /// </summary>
        public const string DtmFunctionsSchemaElementFunction = "Function";

        /// <summary>
        /// DtmFunctions schema element group functions.
        /// </summary>
        public const string DtmFunctionsSchemaGroupFunctions = "Functions";

        /// <summary>
        /// DtmFunctions schema element group standard functions.
        /// </summary>
        public const string DtmFunctionsSchemaGroupStandardFunctions = "StandardFunctions";

        /// <summary>
        /// DtmFunctions schema element standard function.
        /// </summary>
        public const string DtmFunctionsSchemaElementStandardFunction = "StandardFunction";
    }
}
