namespace MelmeNix.Runtime
{
    /// <summary>
    ///Constants for lookup in the containercomponent.ConfigurationContainer config file
    /// </summary>
    internal static class DllSettingConstants
    {
        /// <summary>
        /// XPath expression for the FDT XML schema path.
        /// </summary>
        public const string FdtXmlSchemaPath = @"configuration/appSettings/directorypaths/add[@key = ""FDTXMLSchemas""]";

        /// <summary>
        /// XPath expression for the FDT1 interop communication log directory path.
        /// </summary>
        public const string InteropLogPath = @"configuration/appSettings/directorypaths/add[@key = ""InteropCommunicationLogPath""]";

        /// <summary>
        /// XPath expression for the FDT2 communication log directory path.
        /// </summary>
        public const string Fdt2CommunicationLogPath = @"configuration/appSettings/directorypaths/add[@key = ""FDT2CommunicationLogPath""]";

        /// <summary>
        /// XPath expression for validating the FDT XML schema.
        /// </summary>
        public const string ValidateFdtSchema = @"configuration/appSettings/SchemaValidation/add[@key = ""DoValidation""]";

        /// <summary>
        /// XPath expression for the FDT XML test path.
        /// </summary>
        public const string FdtXmlTestPath = @"configuration/appSettings/directorypaths/add[@key = ""TestXMLPath""]";

        /// <summary>
        /// XPath expression for the DTM thread model.
        /// </summary>
        public const string DtmThreadingModel = @"configuration/appSettings/settings/add[@key = ""DTMThreadingModel""]";

        /// <summary>
        /// XPath expression for FDT1 DTM version validation.
        /// </summary>
        public const string ValidateDeviceTypeChanges = @"configuration/appSettings/settings/add[@key = ""ValidateDeviceTypeChanges""]";

        /// <summary>
        /// XPath expression for the FDT2 DTM thread model.
        /// </summary>
        public const string Fdt2DtmThreadingModel = @"configuration/appSettings/settings/add[@key = ""FDT2DTMThreadingModel""]";

        /// <summary>
        /// XPath expression for forcing the shutdown of the FDT2 surrogate process while no DTM is running in it.
        /// </summary>
        public const string ForceShutdownFdt2SurrogateProcessWhileNoRunningDtmInIt =
            @"configuration/appSettings/settings/add[@key = ""ForceShutdownFdt2SurrogateProcessWhileNoRunningDtmInIt""]";

        /// <summary>
        /// XPath expression for pre-starting the FDT1 surrogate process.
        /// </summary>
        public const string PrestartFdt1SurrogateProcess =
            @"configuration/appSettings/settings/add[@key = ""PrestartFdt1SurrogateProcess""]";

        /// <summary>
        /// XPath expression for the DTM catalog update thread model.
        /// </summary>
        public const string DtmCatalogUpdateThreadingModel = @"configuration/appSettings/settings/add[@key = ""DTMCatalogUpdateThreadingModel""]";

        /// <summary>
        /// XPath expression for the additional FDT2 DTM path.
        /// </summary>
        public const string AdditionalFdt2DtmPath = @"configuration/appSettings/settings/add[@key = ""AdditionalFdt2DtmPath""]";

        /// <summary>
        /// XPath expression for the number of running DTMs.
        /// </summary>
        public const string RunningDtmLimit = @"configuration/appSettings/settings/add[@key = ""RunningDTMLimit""]";

        /// <summary>
        /// XPath expression for the device type id version sensitive behavior.
        /// </summary>
        public const string VersionSensitiveForDeviceType = @"configuration/appSettings/settings/add[@key =""VersionSensitiveForDeviceType""]";

        /// <summary>
        /// XPath expression for the number of running FDT2 DTMs.
        /// </summary>
        public const string RunningFdt2DtmLimit = @"configuration/appSettings/settings/add[@key = ""RunningFDT2DTMLimit""]";

        /// <summary>
        /// XPath expression for disabling collection of unused DTMs while heavy operations.
        /// </summary>
        public const string DisableCollectUnusedDtmWhileHeavyOperations = @"configuration/appSettings/settings/add[@key = ""DisableCollectUnusedDtmWhileHeavyOperations""]";

        /// <summary>
        /// XPath expression for the allow DTM shutdown while online.
        /// </summary>
        public const string AllowShutdownOfDtmWhileOnline = @"configuration/appSettings/settings/add[@key = ""DTMAllowShutdownWhileOnline""]";

        /// <summary>
        ///XPath expression for DTM's used in catalog building.
        /// </summary>
        public const string UseForCatalog = @"configuration/appSettings/settings/add[@key = ""UseForCatalog""]";

        /// <summary>
        /// Constant for using only FDT1 DTMs.
        /// </summary>
        public const string UseOnlyFdt1Dtms = @"FDT1Only";

        /// <summary>
        /// Constant for using only FDT2 DTMs.
        /// </summary>
        public const string UseOnlyFdt2Dtms = @"FDT2Only";

        /// <summary>
        /// Constant for using all DTMs
        /// </summary>
        public const string UseAllDtms = @"AllDtms";

        /// <summary>
        /// XPath expression for DTM bulk data, whether to use a fix root path.
        /// </summary>
        public const string BulkDataUseFixPath = @"configuration/appSettings/settings/dtmBulkData/add[@key = ""UseFixRootPath""]";

        /// <summary>
        /// XPath expression for DTM bulk data, the root path for bulk data.
        /// </summary>
        public const string BulkDataRootPath = @"configuration/appSettings/settings/dtmBulkData/add[@key = ""RootPath""]";

        /// <summary>
        ///XPath expression for filtering by manufacturer id in MatchingManager.
        /// </summary>
        public const string FilterByManufacturerId = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByManufacturerId""]";

        /// <summary>
        ///XPath expression for filtering by device type id in MatchingManager.
        /// </summary>
        public const string FilterByDeviceTypeId = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByDeviceTypeId""]";

        /// <summary>
        ///XPath expression for filtering by hardware revision in MatchingManager.
        /// </summary>
        public const string FilterByHardwareRevision = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByHardwareRevision""]";

        /// <summary>
        /// XPath expression for filtering by software revision in MatchingManager.
        /// </summary>
        public const string FilterBySoftwareRevision = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterBySoftwareRevision""]";

        /// <summary>
        ///XPath expression for filtering by bus protocol version in MatchingManager.
        /// </summary>
        public const string FilterByBusProtocolVersion = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByBusProtocolVersion""]";

        /// <summary>
        ///XPath expression for filtering by values in MatchingManager.
        /// </summary>
        public const string FilterByValues = @"configuration/appSettings/settings/MatchingManager/add[@key = ""filterByValues""]";

        /// <summary>
        /// XPath expression for the timeout value of the DTM shutdown method.
        /// </summary>
        public const string DtmShutdownTimeout = @"configuration/appSettings/timeouts/add[@key = ""DTMShutdownTimeout""]";

        /// <summary>
        /// XPath expression for the timeout value of the DTM offline method.
        /// </summary>
        public const string DtmOfflineRequestTimeout = @"configuration/appSettings/timeouts/add[@key = ""DTMOfflineRequestTimeout""]";

        /// <summary>
        /// XPath expression for the timeout value of the DTM GUI close method.
        /// </summary>
        public const string DtmCloseUiRequestTimeout = @"configuration/appSettings/timeouts/add[@key = ""DTMCloseGUIRequestTimeout""]";

        /// <summary>
        /// XPath expression for the delay value betwean set communication and online call.
        /// </summary>
        public const string DtmOnlineOperationDelay = @"configuration/appSettings/timeouts/add[@key = ""DTMOnlineOperationDelay""]";

        /// <summary>
        /// XPath expression for the delay value of set communication call on a freshly opened transceiver.
        /// </summary>
        public const string DtmSetCommunicationDelay = @"configuration/appSettings/timeouts/add[@key = ""DTMSetCommunicationDelay""]";

        /// <summary>
        /// XPath expression for the private dialog configuration.
        /// </summary>
        [System.Obsolete("")]
        public const string AllowPrivateDtmDialogs = @"configuration/appSettings/userMessage/add[@key = ""allowPrivateDTMDialogs""]";

        /// <summary>
        /// XPath expression for the visualization mode of user messages.
        /// </summary>
        public const string DtmShowUserMessage = @"configuration/appSettings/userMessage/add[@key = ""hasGUI""]";

        /// <summary>
        /// XPath expression for the configured user message status.
        /// </summary>
        public const string DtmUserMessageStatus = @"configuration/appSettings/userMessage/add[@key = ""resultStatus""]";

        /// <summary>
        /// XPath expression for testing the building of a catalog xml file.
        /// </summary>
        [System.Obsolete("")]
        public const string TestMakeCatalogXmlFile = @"configuration/appSettings/testinstances/add[@key = ""MakeCatalogXMLFile""]";

        /// <summary>
        /// XPath expression for the name of the catalog xml file.
        /// </summary>
        [System.Obsolete("")]
        public const string TestMakeCatalogXmlFileName = @"configuration/appSettings/testinstances/add[@key = ""CatalogXMLFile""]";

        /// <summary>
        /// XPath expression for session location.
        /// </summary>
        public const string SessionLocation = @"configuration/appSettings/settings/sessionManagement/add[@key = ""SessionLocation""]"; // *SESSION*

        /// <summary>
        /// XPath expression for supporting sessions.
        /// </summary>
        public const string UseSessions = @"configuration/appSettings/settings/sessionManagement/add[@key = ""UseSessions""]"; // *SESSION*

        /// <summary>
        /// XPath expression for problem report.
        /// </summary>
        public const string ProblemReport = @"configuration/appSettings/settings/sessionManagement/add[@key = ""ProblemReport""]"; // *SESSION*

        /// <summary>
        /// XPath expression for unstable DTMs.
        /// </summary>
        public const string UnstableDtms = @"configuration/appSettings/settings/sessionManagement/add[@key = ""AccidentallyShutdownedDTMs""]";

        /// <summary>
        /// XPath expression for recognizing dtm tag changed.
        /// </summary>
        public const string RecognizeDtmTagChanges = @"configuration/appSettings/settings/add[@key = ""DTMTagChangeAllowed""]";

        /// <summary>
        /// XPath expression for .NET ActiveX support.
        /// </summary>
        public const string DotNetActiveXSupport = @"configuration/appSettings/settings/add[@key = ""DotNetActiveX""]";

        /// <summary>
        /// XPath expression for setting .NET remoting support for .NET ActiveX support.
        /// </summary>
        public const string RegisterRemotingChannelForDotNetActiveX = @"configuration/appSettings/settings/add[@key = ""RegisterRemotingChannelForDotNetActiveX""]";

        /// <summary>
        /// XPath expression for setting OmitCheckForPrimaryProtocol.
        /// </summary>
        public const string OmitCheckForPrimaryProtocol = @"configuration/appSettings/settings/add[@key = ""OmitCheckForPrimaryProtocol""]";

        /// <summary>
        /// XPath expression for <see cref="Fdt2TraceLevel"/>.
        /// </summary>
        public const string Fdt2TraceLevel = @"configuration/appSettings/settings/add[@key = ""Fdt2TraceLevel""]";

        /// <summary>
        /// XPath expression for <see cref="LocalManifestRoot"/>.
        /// </summary>
        public const string LocalManifestRoot = @"configuration/appSettings/settings/add[@key = ""LocalManifestRoot""]";

        /// <summary>
        /// XPath expression for <see cref="StrictDtmInfoListVisibility"/>.
        /// </summary>
        public const string StrictDtmInfoListVisibility = @"configuration/appSettings/settings/add[@key = ""strictDtmInfoListVisibility""]";

        /// <summary>
        /// Default value for <see cref="LocalManifestRoot"/>.
        /// </summary>
        public const string LocalManifestRootDefaultValue = @".\Manifests";

        /// <summary>
        /// XPath expression for using a custom interaction manager.
        /// </summary>
        public const string UseCustomInteractionManager = @"configuration/appSettings/settings/interactionManager/add[@key = ""UseCustomInteractionManager""]";

        /// <summary>
        /// XPath expression for a custom interaction manager assembly path.
        /// </summary>
        public const string CustomInteractionManagerAssemblyPath = @"configuration/appSettings/settings/interactionManager/add[@key = ""AssemblyPath""]";

        /// <summary>
        /// XPath expression for a custom interaction manager class name.
        /// </summary>
        public const string CustomInteractionManagerClassName = @"configuration/appSettings/settings/interactionManager/add[@key = ""ClassName""]";

        /// <summary>
        /// XPath expression to the custom server name for the FDT1 surrogates.
        /// </summary>
        public const string Fdt1SurrogateServer = @"configuration/appSettings/settings/fdt1Surrogate/add[@key = ""Server""]";

        /// <summary>
        /// XPath expression to set StartUpWait value in the fdt 1.x surrogate server.
        /// </summary>
        public const string Fdt1SurrogateServerStartUpWait = @"configuration/appSettings/settings/fdt1Surrogate/add[@key = ""StartUpWait""]";

        /// <summary>
        /// XPath expression to set ActivateCoWait value in the fdt 1.x surrogate server.
        /// </summary>
        public const string Fdt1SurrogateServerActivateCoWait = @"configuration/appSettings/settings/fdt1Surrogate/add[@key = ""ActivateCoWait""]";

        /// <summary>
        /// XPath expression to set FrameCustomWrapperProgId value in the fdt 1.x surrogate server.
        /// </summary>
        public const string Fdt1SurrogateFrameCustomWrapperProgId = @"configuration/appSettings/settings/fdt1Surrogate/add[@key = ""FrameCustomWrapperProgId""]";

        /// <summary>
        /// XPath expression to set DtmCustomWrapperProgId value in the fdt 1.x surrogate server.
        /// </summary>
        public const string Fdt1SurrogateDtmCustomWrapperProgId = @"configuration/appSettings/settings/fdt1Surrogate/add[@key = ""DtmCustomWrapperProgId""]";

        /// <summary>
        /// XPath expression to set DtmUiCustomWrapperProgId value in the fdt 1.x surrogate server.
        /// </summary>
        public const string Fdt1SurrogateDtmUiCustomWrapperProgId = @"configuration/appSettings/settings/fdt1Surrogate/add[@key = ""DtmUiCustomWrapperProgId""]";

        /// <summary>
        /// XPath expression to set CallbackThreadingModel value in the fdt 1.x surrogate server.
        /// </summary>
        public const string Fdt1SurrogateCallbackThreadingModel = @"configuration/appSettings/settings/fdt1Surrogate/add[@key = ""CallbackThreadingModel""]";

        /// <summary>
        /// XPath expression to set DecoupleFdt1DtmEvents value in config file.
        /// </summary>
        public const string DecoupleFdt1DtmEvents = @"configuration/appSettings/settings/add[@key = ""DecoupleFdt1DtmEvents""]";

        /// <summary>
        /// XPath expression to set DoNotDetectOptionalDefaultFunctionId value in config file.
        /// </summary>
        public const string DoNotDetectOptionalDefaultFunctionId = @"configuration/appSettings/settings/add[@key = ""DoNotDetectOptionalDefaultFunctionId""]";

        /// <summary>
        /// XPath expression to set UseStaForCatalog value in config file.
        /// </summary>
        public const string UseStaForCatalog = @"configuration/appSettings/settings/add[@key = ""UseStaForCatalog""]";

        /// <summary>
        /// XPath expression to set AppDomainCreationMode value in config file.
        /// </summary>
        public const string AppDomainCreationMode = @"configuration/appSettings/settings/add[@key = ""AppDomainCreationMode""]";

        /// <summary>
        /// XPath expression to control which memory management strategy should be used.
        /// </summary>
        public const string MemoryManagementStrategy = @"configuration/appSettings/settings/add[@key = ""MemoryManagementStrategy""]";

        /// <summary>
        /// XPath expression to launch the debugger (vsjitdebugger.exe) for the FDT1 surrogate process.
        /// </summary>
        public const string LaunchDebuggerForFdt1SurrogateProcess = @"configuration/appSettings/debug/add[@key = ""LaunchDebuggerForFdt1SurrogateProcess""]";

        /// <summary>
        /// XPath expression to activate the 'cross process window focus handling'.
        /// </summary>
        public const string CrossProcessWindowFocusHandlingEnabled = @"configuration/appSettings/settings/add[@key = ""CrossProcessWindowFocusHandlingEnabled""]";
    }
}
