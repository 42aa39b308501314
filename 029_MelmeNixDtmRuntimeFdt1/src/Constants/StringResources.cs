/*
 * Text keys of the FDT 1.2 DTM container. Each property is computed on every read and returns its
 * own identifier through nameof, so IDtmDataThe returns "IDtmDataThe"; renaming a property changes
 * the text its callers receive.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Texts of the FDT 1.2 DTM container. The texts are not part of the sources: each returns its own name.</summary>
    internal static class StringResources
    {
        /// <summary>
        /// Returns "CheckAndFinalizeContainerException": the value is the identifier itself, not a
        /// message.
        /// </summary>
        internal static string CheckAndFinalizeContainerException => nameof(CheckAndFinalizeContainerException);
        internal static string DTMContainerCannotResolveAuditTrailEvent => nameof(DTMContainerCannotResolveAuditTrailEvent);
        /// <summary>
        /// The eight FdtInterfaceCall keys differ only in their suffix, which names an
        /// IDTMInformation or IDTM call such as OnMessage or Print.
        /// </summary>
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnChannelFunctionChange => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnChannelFunctionChange);
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnMessage => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnMessage);
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnNavigation => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnNavigation);
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnProgress => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMInformationOnProgress);
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnAuditTrailEvent => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnAuditTrailEvent);
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnEndTransaction => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnEndTransaction);
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnStartTransaction => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMOnStartTransaction);
        internal static string FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMPrint => nameof(FdtInterfaceCallWithSystemTagOfDifferentDeviceTypeIDTMPrint);
        /// <summary>
        /// The five IDtmData keys follow; nameof keeps each value equal to its identifier, so
        /// IDtmDataNoDtmDataFdt1Url returns exactly that name.
        /// </summary>
        internal static string IDtmDataExceptionUrl => nameof(IDtmDataExceptionUrl);
        internal static string IDtmDataIndentNewLine => nameof(IDtmDataIndentNewLine);
        internal static string IDtmDataNoDtmDataFdt1 => nameof(IDtmDataNoDtmDataFdt1);
        internal static string IDtmDataNoDtmDataFdt1Url => nameof(IDtmDataNoDtmDataFdt1Url);
        /// <summary>
        /// Being properties rather than const fields, these cannot be used where C# requires a
        /// compile-time constant, such as attribute arguments or switch case labels.
        /// </summary>
        internal static string IDtmDataThe => nameof(IDtmDataThe);
    }
}
