// Stand-in for the FDT 2 common components: private messages exchanged with a DTM.
using System;

namespace Fdt.Dtm
{
    public interface IDtmMessaging
    {
        DtmMessageTypes PrivateMessageTypes { get; }
        IAsyncResult BeginSendMessages(FdtList<DtmRequestMessage> requests, ProgressCallback<FdtList<DtmResponseMessage>> progress, AsyncCallback callback, object asyncState);
        void CancelSendMessages(IAsyncResult asyncResult);
        FdtList<DtmResponseMessage> EndSendMessages(IAsyncResult asyncResult);
    }
}
