/*
 * Partial side of Fdt.Dtm.IDtmUiMessaging: send cancellation goes straight to la. The message
 * types cache is built from UiMessageTypes. Two parameterless notifications are passed on through
 * lb and ld, only when those are set.
 */
using System;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DtmUiMessagingAdapter : Fdt.Dtm.IDtmUiMessaging
    {
        public void CancelSendMessages(IAsyncResult asyncResult)
        {
            la.CancelSendMessages(asyncResult);
        }

        FdtMessageTypesCache CreateMessageTypesCache()
        {
            return (new FdtMessageTypesCache(UiMessageTypes));
        }

        void ForwardFirstEvent()
        {
            if (lb != null)
                lb();
        }

        void ForwardSecondEvent()
        {
            if (ld != null)
                ld();
        }
    }
}
