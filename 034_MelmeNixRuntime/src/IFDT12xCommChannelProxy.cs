using System;

using Ralronex.Fdt100;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Proxy interface that controls the execution of (up to) FDT1.2 active channel objects.
    /// </summary>
    public interface IFDT12xCommChannelProxy : ICommChannelProxy, IProxyBaseFunctions, IDisposable
    {
        #region Properties

        /// <summary>
        /// Interface of the FDT communication object.
        /// </summary>
        IFdtCommunication FDTChannel
        {
            get;
        }

        /// <summary>
        /// Path to communication channel
        /// </summary>
        string ChannelPath
        {
            get;
        }
        #endregion

        /// <summary>
        /// Protocol-specific parameters are exchanged as XML and keyed by protocol identifier.
        /// </summary>
        string GetFDTXmlParameters(string protocolId);
        void SetFDTXMLParameters(string protocolId, string xmlValue);

        /// <summary>
        /// progressCallback reports partial results and finishedCallback the final result;
        /// doFdt12Scanning selects the FDT 1.2 scan path.
        /// </summary>
        void Scan(ScanRequestFdt1 scanRequest, DTMScanResultHandler progressCallback, DTMScanResultHandler finishedCallback, bool doFdt12Scanning);
    }
}
