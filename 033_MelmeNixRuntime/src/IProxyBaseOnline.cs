/*
 * Online side of a DTM proxy: state flags, connecting and disconnecting, parameter upload and
 * download, cancelling an operation, and a hardware scan whose results reach the caller through
 * the passed callback delegate.
 */
using Fdt.Dtm;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Online related operations of a DTM proxy.
    /// </summary>
    public interface IProxyBaseOnline
    {
        bool IsOnline { get; }
        bool IsScanningForHardware { get; }
        SupportedTransfer SupportedOnlineTransfer { get; }
        bool SupportsHardwareScan { get; }
        void GoOnline(ConnectMode connectMode);
        void GoOnline(ConnectMode connectMode, string parentNodeId);
        void GoOffline(bool forced);
        void UploadParameters();
        void DownloadParameters();
        bool CancelOperation();
        void ScanHardware(DTMScanResultHandler callback);
        bool CancelScanHardware();
    }
}
