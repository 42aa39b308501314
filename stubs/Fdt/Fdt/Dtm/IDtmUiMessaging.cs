// Stand-in for the FDT 2 common components: messages between a DTM and its user interfaces.
using System;

namespace Fdt.Dtm
{
    public interface IDtmUiMessaging
    {
        event TransactionStartedEventHandler TransactionStarted;
        event TransactionCommittedEventHandler TransactionCommitted;
        event TransactionClosedEventHandler TransactionClosed;
        event DtmUiEventOccuredEventHandler DtmSpecificEventOccured;
        DtmMessageTypes UiMessageTypes { get; }
        IAsyncResult BeginSendMessages(FdtList<DtmRequestMessage> requests, ProgressCallback<FdtList<DtmResponseMessage>> progress, AsyncCallback callback, object asyncState);
        void CancelSendMessages(IAsyncResult asyncResult);
        FdtList<DtmResponseMessage> EndSendMessages(IAsyncResult asyncResult);
    }
}
