/*
 * Holds XPath expressions that each pick one add element, by its key attribute, from a section
 * under configuration/appSettings, plus one default relative path for the local manifest root. The
 * strings only locate settings; reading the selected element and interpreting its value happen in
 * whatever code evaluates these expressions. Because every member is const, each value is copied
 * into any assembly that uses it at compile time, so changing one means rebuilding those callers.
 */
namespace MelmeNix.Runtime
{
    /// <summary>
    /// Every member is a public const string, so the class has no state and needs no initialization
    /// or call order.
    /// </summary>
    public static class DllSettingConstants
    {
        // do not delete these constants
        public const string EnabledFdtVersions = @"configuration/appSettings/settings/add[@key = ""EnabledFdtVersions""]";

        public const string FdtXmlSchemaPath = @"configuration/appSettings/directorypaths/add[@key = ""FDTXMLSchemas""]";
        public const string InteropLogPath = @"configuration/appSettings/directorypaths/add[@key = ""InteropCommunicationLogPath""]";
        public const string Fdt2CommunicationLogPath = @"configuration/appSettings/directorypaths/add[@key = ""FDT2CommunicationLogPath""]";

        /// <summary>
        /// This key lives in its own SchemaValidation section, so a DoValidation entry placed under
        /// settings would not be found by this expression.
        /// </summary>
        public const string ValidateFdtSchema = @"configuration/appSettings/SchemaValidation/add[@key = ""DoValidation""]";

        public const string FdtXmlTestPath = @"configuration/appSettings/directorypaths/add[@key = ""TestXMLPath""]";

        /// <summary>
        /// This and the other non-verbatim constants escape quotes as \" while the verbatim ones
        /// double them; both forms produce the same XPath text, with the key in double quotes.
        /// </summary>
        public const string DtmThreadingModel = "configuration/appSettings/settings/add[@key = \"DTMThreadingModel\"]";

        public const string ValidateDeviceTypeChanges = "configuration/appSettings/settings/add[@key = \"ValidateDeviceTypeChanges\"]";

        public const string Fdt2DtmThreadingModel = "configuration/appSettings/settings/add[@key = \"FDT2DTMThreadingModel\"]";

        public const string Fdt3DtmThreadingModel = "configuration/appSettings/settings/add[@key = \"FDT3DTMThreadingModel\"]";

        public const string ForceShutdownFdt2SurrogateProcessWhileNoRunningDtmInIt = "configuration/appSettings/settings/add[@key = \"ForceShutdownFdt2SurrogateProcessWhileNoRunningDtmInIt\"]";

        public const string AdditionalFdt2DtmPath = "configuration/appSettings/settings/add[@key = \"AdditionalFdt2DtmPath\"]";

        public const string PrestartFdt1SurrogateProcess = "configuration/appSettings/settings/add[@key = \"PrestartFdt1SurrogateProcess\"]";

        public const string DtmCatalogUpdateThreadingModel = "configuration/appSettings/settings/add[@key = \"DTMCatalogUpdateThreadingModel\"]";

        /// <summary>
        /// Each of these three is a separate key, so a value set for RunningDTMLimit is not picked
        /// up by the expressions for the FDT2 or FDT3 limits, and the reverse.
        /// </summary>
        public const string RunningDtmLimit = "configuration/appSettings/settings/add[@key = \"RunningDTMLimit\"]";
        public const string RunningFdt2DtmLimit = "configuration/appSettings/settings/add[@key = \"RunningFDT2DTMLimit\"]";
        public const string RunningFdt3DtmLimit = "configuration/appSettings/settings/add[@key = \"RunningFDT3DTMLimit\"]";

        /// <summary>
        /// The missing space after = changes nothing, since XPath ignores whitespace around
        /// operators; this selects the same element as the spaced form used elsewhere.
        /// </summary>
        public const string VersionSensitiveForDeviceType = "configuration/appSettings/settings/add[@key =\"VersionSensitiveForDeviceType\"]";

        public const string TreatProgIdAvailableFdt1DtmAsInstalled = "configuration/appSettings/settings/add[@key =\"TreatProgIdAvailableFdt1DtmAsInstalled\"]";

        public const string DisableCollectUnusedDtmWhileHeavyOperations = "configuration/appSettings/settings/add[@key = \"DisableCollectUnusedDtmWhileHeavyOperations\"]";

        /// <summary>
        /// The constant name differs from the key it selects. DTMAllowShutdownWhileOnline is the
        /// text that must appear in the config file.
        /// </summary>
        public const string AllowShutdownOfDtmWhileOnline = "configuration/appSettings/settings/add[@key = \"DTMAllowShutdownWhileOnline\"]";

        public const string SendDisconnectRequestToFdt2ParentIfFdt1ChildMissed = "configuration/appSettings/settings/add[@key = \"SendDisconnectRequestToFdt2ParentIfFdt1ChildMissed\"]";
        public const string SendDisconnectRequestToFdt3ParentIfFdt1ChildMissed = "configuration/appSettings/settings/add[@key = \"SendDisconnectRequestToFdt3ParentIfFdt1ChildMissed\"]";

        /// <summary>
        /// This is one level deeper, under settings/dtmBulkData. The full parent path is part of
        /// the match, so this RootPath is a different element from any RootPath key in another
        /// section.
        /// </summary>
        public const string BulkDataUseFixPath = @"configuration/appSettings/settings/dtmBulkData/add[@key = ""UseFixRootPath""]";

        public const string BulkDataRootPath = @"configuration/appSettings/settings/dtmBulkData/add[@key = ""RootPath""]";

        /// <summary>
        /// The MatchingManager keys start with a lowercase f, unlike most keys here, and must be
        /// written that way in the config file for the expression to match.
        /// </summary>
        public const string FilterByManufacturerId = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByManufacturerId""]";

        public const string FilterByDeviceTypeId = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByDeviceTypeId""]";

        public const string FilterByHardwareRevision = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByHardwareRevision""]";

        public const string FilterBySoftwareRevision = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterBySoftwareRevision""]";

        public const string FilterByBusProtocolVersion = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByBusProtocolVersion""]";

        public const string FilterByValues = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByValues""]";

        /// <summary>
        /// Timeout and delay keys sit under a timeouts section. These expressions only locate the
        /// entries; units and parsing come from the code that reads them.
        /// </summary>
        public const string DtmShutdownTimeout = "configuration/appSettings/timeouts/add[@key = \"DTMShutdownTimeout\"]";

        public const string DtmOfflineRequestTimeout = "configuration/appSettings/timeouts/add[@key = \"DTMOfflineRequestTimeout\"]";
        /// <summary>
        /// The key selected here is DTMCloseGUIRequestTimeout, not the constant's own spelling.
        /// </summary>
        public const string DtmCloseUiRequestTimeout = "configuration/appSettings/timeouts/add[@key = \"DTMCloseGUIRequestTimeout\"]";
        public const string DtmOnlineOperationDelay = "configuration/appSettings/timeouts/add[@key = \"DTMOnlineOperationDelay\"]";
        public const string DtmSetCommunicationDelay = "configuration/appSettings/timeouts/add[@key = \"DTMSetCommunicationDelay\"]";

        public const string AllowPrivateDtmDialogs = @"configuration/appSettings/userMessage/add[@key = ""allowPrivateDTMDialogs""]";

        /// <summary>
        /// This selects the hasGUI key despite the constant's name. The same userMessage section
        /// also holds the allowPrivateDTMDialogs and resultStatus keys.
        /// </summary>
        public const string DtmShowUserMessage = @"configuration/appSettings/userMessage/add[@key = ""hasGUI""]";

        public const string DtmUserMessageStatus = @"configuration/appSettings/userMessage/add[@key = ""resultStatus""]";

        /// <summary>
        /// Both test entries sit under testinstances, apart from the regular settings.
        /// </summary>
        public const string TestMakeCatalogXmlFile = @"configuration/appSettings/testinstances/add[@key = ""MakeCatalogXMLFile""]";

        public const string TestMakeCatalogXmlFileName = @"configuration/appSettings/testinstances/add[@key = ""CatalogXMLFile""]";

        /// <summary>
        /// This selects DTMTagChangeAllowed, a key whose text differs from the constant name.
        /// </summary>
        public const string RecognizeDtmTagChanges = "configuration/appSettings/settings/add[@key = \"DTMTagChangeAllowed\"]";

        public const string DotNetActiveXSupport = "configuration/appSettings/settings/add[@key = \"DotNetActiveX\"]";

        public const string Fdt2TraceLevel = "configuration/appSettings/settings/add[@key = \"Fdt2TraceLevel\"]";
        public const string Fdt3TraceLevel = "configuration/appSettings/settings/add[@key = \"Fdt3TraceLevel\"]";

        public const string LocalManifestRoot = "configuration/appSettings/settings/add[@key = \"LocalManifestRoot\"]";
        /// <summary>
        /// The key starts with a lowercase s, unlike the constant name.
        /// </summary>
        public const string StrictDtmInfoListVisibility = "configuration/appSettings/settings/add[@key = \"strictDtmInfoListVisibility\"]";
        /// <summary>
        /// This is not an XPath but a relative directory path, .\Manifests. Its name marks it as
        /// the default for LocalManifestRoot, but nothing in this class applies it.
        /// </summary>
        public const string LocalManifestRootDefaultValue = @".\Manifests";

        public const string UseCustomInteractionManager = "configuration/appSettings/settings/interactionManager/add[@key = \"UseCustomInteractionManager\"]";
        public const string CustomInteractionManagerAssemblyPath = "configuration/appSettings/settings/interactionManager/add[@key = \"AssemblyPath\"]";
        public const string CustomInteractionManagerClassName = "configuration/appSettings/settings/interactionManager/add[@key = \"ClassName\"]";

        /// <summary>
        /// These use the same three key names as the interactionManager group, but under
        /// interactionManagerFdt3, so the two groups are separate elements and take separate
        /// values.
        /// </summary>
        public const string UseCustomInteractionManagerFdt3 = "configuration/appSettings/settings/interactionManagerFdt3/add[@key = \"UseCustomInteractionManager\"]";
        public const string CustomInteractionManagerAssemblyPathFdt3 = "configuration/appSettings/settings/interactionManagerFdt3/add[@key = \"AssemblyPath\"]";
        public const string CustomInteractionManagerClassNameFdt3 = "configuration/appSettings/settings/interactionManagerFdt3/add[@key = \"ClassName\"]";

        /// <summary>
        /// The fdt1Surrogate entries form one subsection. Keys such as Server and StartUpWait are
        /// unique only within it.
        /// </summary>
        public const string Fdt1SurrogateServer = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"Server\"]";
        public const string Fdt1SurrogateServerStartUpWait = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"StartUpWait\"]";

        public const string Fdt1SurrogateServerActivateCoWait = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"ActivateCoWait\"]";

        public const string Fdt1SurrogateFrameCustomWrapperProgId = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"FrameCustomWrapperProgId\"]";
        public const string Fdt1SurrogateDtmCustomWrapperProgId = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"DtmCustomWrapperProgId\"]";
        public const string Fdt1SurrogateDtmUiCustomWrapperProgId = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"DtmUiCustomWrapperProgId\"]";
        public const string Fdt1SurrogateCallbackThreadingModel = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"CallbackThreadingModel\"]";

        public const string DecoupleFdt1DtmEvents = "configuration/appSettings/settings/add[@key = \"DecoupleFdt1DtmEvents\"]";

        public const string DoNotDetectOptionalDefaultFunctionId = "configuration/appSettings/settings/add[@key = \"DoNotDetectOptionalDefaultFunctionId\"]";

        public const string UseStaForCatalog = "configuration/appSettings/settings/add[@key = \"UseStaForCatalog\"]";

        public const string AppDomainCreationMode = "configuration/appSettings/settings/add[@key = \"AppDomainCreationMode\"]";

        public const string MemoryManagementStrategy = "configuration/appSettings/settings/add[@key = \"MemoryManagementStrategy\"]";

        /// <summary>
        /// These two keys sit under a debug section rather than settings, so entries placed under
        /// settings would not match.
        /// </summary>
        public const string LaunchDebuggerForFdt1SurrogateProcess = "configuration/appSettings/debug/add[@key = \"LaunchDebuggerForFdt1SurrogateProcess\"]";
        public const string LogFdt1Communications = "configuration/appSettings/debug/add[@key = \"LogFdt1Communications\"]";

        public const string CrossProcessWindowFocusHandlingEnabled = "configuration/appSettings/settings/add[@key = \"CrossProcessWindowFocusHandlingEnabled\"]";

        public const string HartBasicAndFskInteroperabilityEnabled = "configuration/appSettings/settings/add[@key = \"HartBasicAndFskInteroperabilityEnabled\"]";

        /// <summary>
        /// This selects directly under settings, like most flags here. The key repeats the constant
        /// name, including the FDT121 capitals, which must match the config file exactly.
        /// </summary>
        public const string IdentifyFDT121DeviceTypeWithItsId = "configuration/appSettings/settings/add[@key = \"IdentifyFDT121DeviceTypeWithItsId\"]";
    }
}
