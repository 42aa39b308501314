// Stand-in for the FDT 2 common components: upload, download and device status of a DTM.
using System;

namespace Fdt.Dtm
{
    public interface IOnlineOperation
    {
        event DeviceStatusChangedEventHandler DeviceStatusChanged;
        SupportedTransfer SupportedTransfers { get; }
        IAsyncResult BeginReadDataFromDevice(ProgressCallback progress, AsyncCallback callback, object asyncState);
        void CancelReadDataFromDevice(IAsyncResult asyncResult);
        void EndReadDataFromDevice(IAsyncResult asyncResult);
        IAsyncResult BeginWriteDataToDevice(ProgressCallback progress, AsyncCallback callback, object asyncState);
        void CancelWriteDataToDevice(IAsyncResult asyncResult);
        void EndWriteDataToDevice(IAsyncResult asyncResult);
        IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState);
        DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult);
    }
}
