/*
 * Supplies message texts as static get-only properties, each equal to its own identifier through
 * nameof, so every text is fixed when the assembly is built and needs no lookup. The properties
 * are declared in ordinal, case-sensitive order of their names, which gives a new entry one place
 * to go. The class is internal, reachable from this assembly and from the two assemblies named
 * with InternalsVisibleTo.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (RuntimeFrameResources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class RuntimeFrameResources
    {
        /// <summary>
        /// The exception-class words at the start of a name are only part of the text: these
        /// getters return a string and create or throw no exception.
        /// </summary>
        internal static string ArgumentExceptionEmptyXml => nameof(ArgumentExceptionEmptyXml);
        internal static string ArgumentExceptionInvalidByteHexString => nameof(ArgumentExceptionInvalidByteHexString);
        internal static string ArgumentExceptionInvalidDeviceTypeInfoXml => nameof(ArgumentExceptionInvalidDeviceTypeInfoXml);
        internal static string ArgumentExceptionInvalidFunctionId => nameof(ArgumentExceptionInvalidFunctionId);
        internal static string ArgumentExceptionInvalidProgId => nameof(ArgumentExceptionInvalidProgId);
        internal static string ArgumentExceptionInvalidXmlSchemaPath => nameof(ArgumentExceptionInvalidXmlSchemaPath);
        internal static string ArgumentExceptionSupportedVersionOfCatalogEntryIsWrong => nameof(ArgumentExceptionSupportedVersionOfCatalogEntryIsWrong);
        /// <summary>
        /// The trailing 0 is a digit of the identifier, not a {0} placeholder:
        /// string.Format(ArgumentMustImplement0, "IFoo") returns "ArgumentMustImplement0" and drops
        /// "IFoo".
        /// </summary>
        internal static string ArgumentMustImplement0 => nameof(ArgumentMustImplement0);
        internal static string ArgumentNullExceptionDtmPersistentDataValueShouldNotBeNull => nameof(ArgumentNullExceptionDtmPersistentDataValueShouldNotBeNull);
        internal static string ArgumentNullExceptionInvalidChannelId => nameof(ArgumentNullExceptionInvalidChannelId);
        internal static string ArgumentNullExceptionInvalidDtmDeviceTypeInfoXmlFragment => nameof(ArgumentNullExceptionInvalidDtmDeviceTypeInfoXmlFragment);
        internal static string ArgumentNullExceptionInvalidDtmId => nameof(ArgumentNullExceptionInvalidDtmId);
        internal static string ArgumentNullExceptionInvalidFdtVersionObject => nameof(ArgumentNullExceptionInvalidFdtVersionObject);
        internal static string ArgumentNullExceptionInvalidFunctionId => nameof(ArgumentNullExceptionInvalidFunctionId);
        internal static string ArgumentNullExceptionInvalidProgId => nameof(ArgumentNullExceptionInvalidProgId);
        internal static string ArgumentNullExceptionInvalidXml => nameof(ArgumentNullExceptionInvalidXml);
        internal static string ArgumentNullExceptionInvalidXmlSchemaPath => nameof(ArgumentNullExceptionInvalidXmlSchemaPath);
        internal static string CreateCommChannelProxyForChannelId => nameof(CreateCommChannelProxyForChannelId);
        internal static string CreatedCommunicationChannelProxyAndNumberOfFoundChannels => nameof(CreatedCommunicationChannelProxyAndNumberOfFoundChannels);
        /// <summary>
        /// Ordinal order compares character codes, and 'T' (0x54) comes before 'i' (0x69), so this
        /// entry stands before DisposingDtmProxy. Its DTM also stays distinct from the Dtm in
        /// DtmFunctionNotSupportedExceptionCannotRequestDeviceAddress under an ordinal comparison,
        /// since nameof keeps casing.
        /// </summary>
        internal static string DTMFunctionNotSupportedExceptionIFdtChannelSubTopologyNotImplemented => nameof(DTMFunctionNotSupportedExceptionIFdtChannelSubTopologyNotImplemented);
        internal static string DisposingDtmProxy => nameof(DisposingDtmProxy);
        internal static string DtmExceptionExceptionDuringExecutionOfFunction => nameof(DtmExceptionExceptionDuringExecutionOfFunction);
        internal static string DtmFunctionNotSupportedExceptionCannotRequestDeviceAddress => nameof(DtmFunctionNotSupportedExceptionCannotRequestDeviceAddress);
        internal static string ExceptionXmlValidationError => nameof(ExceptionXmlValidationError);
        internal static string Fdt1DeserializerExceptionRequiredAttributeIsMissing => nameof(Fdt1DeserializerExceptionRequiredAttributeIsMissing);
        /// <summary>
        /// Each Fdt1SurrogateProcessFactory text begins with the same 48 characters,
        /// "Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_" (27 + 1 + 19 + 1), so two of them
        /// differ only after that point; appending ProcessStarted gives a 62-character text.
        /// </summary>
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_CallingCreateFdt1SurrogateControllerTwoStepInit => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_CallingCreateFdt1SurrogateControllerTwoStepInit);
        /// <summary>
        /// The closing underscore belongs to the identifier, so the returned text ends in an
        /// underscore too.
        /// </summary>
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_CallingInit_ => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_CallingInit_);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_DefinedPath => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_DefinedPath);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ExceptionDuringStartupOfSurrogateProcess => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ExceptionDuringStartupOfSurrogateProcess);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_FailedToGetNativeTypeSurrogateController => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_FailedToGetNativeTypeSurrogateController);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_NativeSurrogateWasInstantiated => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_NativeSurrogateWasInstantiated);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ParametersUsedForSurrogate => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ParametersUsedForSurrogate);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_PathToUse => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_PathToUse);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ProcessStarted => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ProcessStarted);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_StartingProcess => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_StartingProcess);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateOfTypeCanNotBeFound => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateOfTypeCanNotBeFound);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateOfTypeNotFound => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateOfTypeNotFound);
        /// <summary>
        /// Although the name ends in Template, its text has no braces, so string.Format with a path
        /// argument cannot raise a FormatException and returns the name with the path left out.
        /// </summary>
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogatePathIsNotValidTemplate => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogatePathIsNotValidTemplate);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessIsTryingToExit => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessIsTryingToExit);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessOperationFailed => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessOperationFailed);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessTerminated => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessTerminated);
        /// <summary>
        /// SurrogateProcessTerminated, one line up, is a prefix of this text, so a StartsWith check
        /// on the shorter text matches both, while an ordinal Equals tells them apart.
        /// </summary>
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessTerminatedExceptionTemplate => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessTerminatedExceptionTemplate);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessWrapperWasInstantiated => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessWrapperWasInstantiated);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateTimeoutSet => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateTimeoutSet);
        internal static string Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_WaitingForSurrogateProcessOperationTimedOut => nameof(Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_WaitingForSurrogateProcessOperationTimedOut);
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceType => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceType);
        internal static string FormatExceptionInvalidBytaDataLength => nameof(FormatExceptionInvalidBytaDataLength);
        internal static string IDtmChannelGetChannelsCall => nameof(IDtmChannelGetChannelsCall);
        internal static string IFdtChannelScanScanRequestCallPerforming => nameof(IFdtChannelScanScanRequestCallPerforming);
        internal static string IFdtChannelScanScanRequestCallRefused => nameof(IFdtChannelScanScanRequestCallRefused);
        internal static string IFdtChannelScanScanRequestCallThrewException => nameof(IFdtChannelScanScanRequestCallThrewException);
        internal static string IFdtChannelSubTopologyScanRequestCallPerforming => nameof(IFdtChannelSubTopologyScanRequestCallPerforming);
        internal static string IFdtChannelSubTopologyScanRequestCallRefused => nameof(IFdtChannelSubTopologyScanRequestCallRefused);
        internal static string IFdtChannelSubTopologyScanRequestCallThrewException => nameof(IFdtChannelSubTopologyScanRequestCallThrewException);
        internal static string IFdtCommunicationGetSupportedProtocolsCall => nameof(IFdtCommunicationGetSupportedProtocolsCall);
        internal static string InitializeDtmProxy => nameof(InitializeDtmProxy);
        internal static string InvalidDtmStateExceptionDtmNeedsToBeOnline => nameof(InvalidDtmStateExceptionDtmNeedsToBeOnline);
        internal static string InvalidOperationExceptionHardwareScanningIsNotActive => nameof(InvalidOperationExceptionHardwareScanningIsNotActive);
        internal static string InvalidOperationExceptionScanningAlreadyActive => nameof(InvalidOperationExceptionScanningAlreadyActive);
        internal static string InvalidOperationExceptionScanningIsNotActive => nameof(InvalidOperationExceptionScanningIsNotActive);
        internal static string InvalidOperationExceptionSpecifiedReportDoesNotExist => nameof(InvalidOperationExceptionSpecifiedReportDoesNotExist);
        /// <summary>
        /// This text and the next share the 28-character stem "InvalidOperationExceptionSta" and
        /// differ only in AlreadyRunning or IsNotRunning, giving texts of 42 and 40 characters.
        /// </summary>
        internal static string InvalidOperationExceptionStaAlreadyRunning => nameof(InvalidOperationExceptionStaAlreadyRunning);
        internal static string InvalidOperationExceptionStaIsNotRunning => nameof(InvalidOperationExceptionStaIsNotRunning);
        internal static string InvalidOperationExceptionUseOfOldDotNetFramework => nameof(InvalidOperationExceptionUseOfOldDotNetFramework);
        internal static string NotSupportedExceptionNoFdtElementInFdtDataTypesSchema => nameof(NotSupportedExceptionNoFdtElementInFdtDataTypesSchema);
        internal static string NotSupportedExceptionUnknownDtmCategory => nameof(NotSupportedExceptionUnknownDtmCategory);
        internal static string NotSupportedExceptionUnknownDtmType => nameof(NotSupportedExceptionUnknownDtmType);
        internal static string RuntimeFrameExceptionTheDtmCanNotBeImported => nameof(RuntimeFrameExceptionTheDtmCanNotBeImported);
        /// <summary>
        /// Does not begin with the 48-character Fdt1SurrogateProcessFactory prefix, so a prefix
        /// check for that group leaves it out.
        /// </summary>
        internal static string UnexpectedExitOfFdt1SurrogateProcess => nameof(UnexpectedExitOfFdt1SurrogateProcess);
    }
}
