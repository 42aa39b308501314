// Stand-in for the FDT 2 common components: the process image of a bus master DTM.
using System;

namespace Fdt.Dtm.ProcessImage
{
    public interface IProcessImage
    {
        event ProcessImageChangedEventHandler ProcessImageChanged;
        FdtList<BusMasterInfo> BusMasterInfo { get; set; }
        IAsyncResult BeginGetProcessImageInfo(string masterId, ProgressCallback progress, AsyncCallback callback, object asyncState);
        void CancelGetProcessImageInfo(IAsyncResult asyncResult);
        ProcessImageInfo EndGetProcessImageInfo(IAsyncResult asyncResult);
        IAsyncResult BeginSetProcessImageInfo(string masterId, ProcessImageInfo processImageDescription, ProgressCallback progress, AsyncCallback callback, object asyncState);
        void EndSetProcessImageInfo(IAsyncResult asyncResult);
        void SetIOSignalInfo(string id, string frameApplicationTag, bool isLocked);
    }
}
