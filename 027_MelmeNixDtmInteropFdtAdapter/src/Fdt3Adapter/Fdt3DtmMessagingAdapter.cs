/*
 * Forwards message cancellation to the wrapped messaging object and builds a FdtMessageTypesCache
 * from this adapter's own PrivateMessageTypes.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    using System;

    internal partial class Fdt3DtmMessagingAdapter : Fdt.Dtm.IDtmMessaging
    {
        public void CancelSendMessages(IAsyncResult ar)
        {
            _fdt3DtmMessaging.CancelSendMessages(ar);
        }

        private FdtMessageTypesCache PrivateMessageTypesCreate()
        {
            return new FdtMessageTypesCache(this.PrivateMessageTypes);
        }
    }
}
