// Stand-in for the FDT 2 common components: the process data (I/O signals) of a DTM.
using System;

namespace Fdt.Dtm.IO
{
    public interface IProcessData
    {
        event ProcessDataChangedEventHandler ProcessDataChanged;
        IAsyncResult BeginGetProcessData(Guid protocolId, AsyncCallback callback, object asyncState);
        ProcessDataInfo EndGetProcessData(IAsyncResult asyncResult);
        void SetIOSignalInfo(Guid protocolId, string id, string frameApplicationTag, bool isLocked);
    }
}
