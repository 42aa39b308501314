// Stand-in for the FDT 3 common components: the messaging of a DTM with its web user interface, in JSON form.
using System;

namespace Fdt.Fits
{
    public interface IDtmUiMessagingJson
    {
        event Action<DtmWebUiMessage[]> DtmSpecificEventOccuredJson;

        event TransactionStartedEventHandler TransactionStarted;

        event Action<FdtFitsDataSubSetInfo[]> TransactionCommittedJson;

        event TransactionClosedEventHandler TransactionClosed;

        IAsyncResult BeginSendMessagesJson(FdtFitsRequest request, AsyncCallback callback, object asyncState);

        FdtFitsResponse EndSendMessagesJson(IAsyncResult asyncResult);

        void CancelSendMessagesJson(IAsyncResult asyncResult);
    }
}
