namespace MelmeNix.Runtime
{
    /// <summary>
    /// Result of a hardware scan.
    /// </summary>
    public interface IScanResult
    {
        /// <summary>
        /// Provisional results may still change; Final and Error end the scan.
        /// </summary>
        ScanResultStates ResultState { get; }
    }
}
