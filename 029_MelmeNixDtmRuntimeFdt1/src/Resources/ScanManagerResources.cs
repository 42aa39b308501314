/*
 * Supplies fixed message texts, each property returning its identifier through nameof, and
 * declares them in ordinal, case-sensitive order of their names. Because no lookup takes place, a
 * text never varies with culture and no getter can fail.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (ScanManagerResources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class ScanManagerResources
    {
        internal static string DtmExceptionIDtmHardwareIdentificationCancelActionCallFailed => nameof(DtmExceptionIDtmHardwareIdentificationCancelActionCallFailed);
        internal static string DtmExceptionIFdtChannelScanCancelActionCallFailed => nameof(DtmExceptionIFdtChannelScanCancelActionCallFailed);
        internal static string DtmFunctionNotSupportedExceptionDtmFunctionNotSupported => nameof(DtmFunctionNotSupportedExceptionDtmFunctionNotSupported);
        internal static string DtmScanRequestExceptionIDtmHardwareIdentificationScanHardwareRequestCallFailed => nameof(DtmScanRequestExceptionIDtmHardwareIdentificationScanHardwareRequestCallFailed);
        internal static string ElveLinExceptionCannotTransformFdt121IdentificationDocument => nameof(ElveLinExceptionCannotTransformFdt121IdentificationDocument);
        internal static string InvalidOperationExceptionNoScanOperationRunning => nameof(InvalidOperationExceptionNoScanOperationRunning);
        /// <summary>
        /// This entry precedes the ScanResponse one because 'O' sorts before 'S'; both share the
        /// 22-character stem "LogErrorIDtmScanEvents".
        /// </summary>
        internal static string LogErrorIDtmScanEventsOnScanHardwareResponseCallContainsNoData => nameof(LogErrorIDtmScanEventsOnScanHardwareResponseCallContainsNoData);
        internal static string LogErrorIDtmScanEventsScanResponseCallContainsNoData => nameof(LogErrorIDtmScanEventsScanResponseCallContainsNoData);
        internal static string LogInfoCallIDtmHardwareIdentificationCancelActionFunction => nameof(LogInfoCallIDtmHardwareIdentificationCancelActionFunction);
        internal static string LogInfoCallIDtmHardwareIdentificationScanHardwareRequestFunction => nameof(LogInfoCallIDtmHardwareIdentificationScanHardwareRequestFunction);
        internal static string LogInfoCallIFdtChannelScanCancelActionFunction => nameof(LogInfoCallIFdtChannelScanCancelActionFunction);
        internal static string RuntimeFrameExceptionCannotTransformFdt12ScanResult => nameof(RuntimeFrameExceptionCannotTransformFdt12ScanResult);
        internal static string RuntimeFrameExceptionScanResponseInvalid => nameof(RuntimeFrameExceptionScanResponseInvalid);
        /// <summary>
        /// Ordinal order puts ScanResponseInvalid before this entry since 'R' (0x52) precedes 'r'
        /// (0x72). The texts keep that casing, so a case-sensitive search for "ScanResult" finds
        /// neither.
        /// </summary>
        internal static string RuntimeFrameExceptionScanresultCanNotBeAssembled => nameof(RuntimeFrameExceptionScanresultCanNotBeAssembled);
        /// <summary>
        /// Transformer01 returns "Transformer01"; the leading zero is a character of the name, not
        /// a number, so no padding or parsing is involved.
        /// </summary>
        internal static string Transformer01 => nameof(Transformer01);
        internal static string Transformer02 => nameof(Transformer02);
        internal static string Transformer03 => nameof(Transformer03);
        internal static string Transformer04 => nameof(Transformer04);
        internal static string Transformer05 => nameof(Transformer05);
        internal static string Transformer07 => nameof(Transformer07);
    }
}
