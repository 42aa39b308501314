/*
 * Configuration XPaths of the state machine's timing and dialog settings, plus the names needed to
 * read the online state and communication error out of a DTM information document.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Settings of the FDT 1.2 state machine and names of the DTM information's online state and communication error.</summary>
    internal static class ParameterNames
    {
        /// <summary>
        /// Each setting path selects the add element under appSettings/settings whose key attribute
        /// matches.
        /// </summary>
        internal const string DtmRespondTimeoutTag = "configuration/appSettings/settings/add[@key = \"DtmRespondTimeout\"]";
        internal const string CommOnlineStateDelayTag = "configuration/appSettings/settings/add[@key = \"CommOnlineStateDelay\"]";
        internal const string DtmPreparationWarningDialogDelay = "configuration/appSettings/settings/add[@key = \"DtmPreparationWarningDialogDelay\"]";
        internal const string DtmEnvironmentTag = "configuration/appSettings/settings/add[@key = \"DtmEnvironment\"]";
        internal const string HideDialog = "configuration/appSettings/settings/add[@key = \"HideDialog\"]";
        internal const string DtmNamespacePrefix = "ns";
        internal const string DtmInfoMinimum = "x-schema:DTMInformationSchema.xml";
        internal const string FdtNamespacePrefix = "fdt";
        internal const string FdtInfo = "x-schema:FDTDataTypesSchema.xml";
        /// <summary>
        /// Needs ns bound to DtmInfoMinimum and fdt bound to FdtInfo; the state attribute of the
        /// selected OnlineState element holds the state.
        /// </summary>
        internal const string DtmInfoStateNode = "ns:FDT/ns:DtmInfo/fdt:OnlineState";
        internal const string StateAttribute = "state";
        /// <summary>
        /// The selected CommunicationError element carries the channel, errorType and errorCode
        /// attributes named below.
        /// </summary>
        internal const string DtmInfoErrorNode = "ns:FDT/ns:DtmInfo/fdt:CommunicationError";
        internal const string ErrorChannelAttr = "channel";
        internal const string ErrorTypeAttr = "errorType";
        internal const string ComErrorCodeAttr = "errorCode";
        internal const string Undefined = "undefined";
    }
}
