namespace MelmeNix.Runtime
{
    /// <summary>
    /// State of a scan result.
    /// </summary>
    public enum ScanResultStates
    {
        /// <summary>
        /// Provisional is 0, Final is 1 and Error is 2.
        /// </summary>
        Provisional = 0,
        Final = 1,
        Error = 2,

        // The same values under the names the FDT 3 runtime uses.
        Intermediate = Provisional,
        Valid = Final,
        Completed = Final,
        Failed = Error,

        // The same value under the name the FDT 2 runtime uses.
        Ok = Final,

        // The FDT 1.2 scan result states (FDTScanResultSchema): a success is final, a warning and a cancel are their own.
        Success = Final,
        Warning = 3,
        Canceled = 4
    }
}
