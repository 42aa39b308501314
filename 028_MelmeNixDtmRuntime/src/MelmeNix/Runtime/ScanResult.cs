using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// wrapper for the scan result of a DTM scan operation
    /// the scan result can either be a DtmScanResult or a ProtocolScanResult
    /// the actual data can be accessed by Protocol, CommChannelID, Address and FdtParameters
    /// Protocol only makes sense in multi protocol DTMs
    /// </summary>
    [Serializable]
    public class ScanResult : IScanResult
    {
        protected ScanResult()
        {
        }

        /// <summary>
        /// to be set in subclasses
        /// </summary>
        public ScanResultStates ResultState
        {
            get;protected set;
        }
    }
}
