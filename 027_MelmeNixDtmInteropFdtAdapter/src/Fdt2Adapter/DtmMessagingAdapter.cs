/*
 * Forwards message cancellation to ja and builds a message-type cache from PrivateMessageTypes.
 */
using Fdt.Dtm;
using System;
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DtmMessagingAdapter : IDtmMessaging
    {
        public void CancelSendMessages(IAsyncResult asyncResult)
		{
			ja.CancelSendMessages(asyncResult);
		}
		/// <summary>
		/// Each call builds a new FdtMessageTypesCache, so callers that want reuse must keep the
		/// result.
		/// </summary>
		private FdtMessageTypesCache CreateMessageTypesCache()
		{
			return new FdtMessageTypesCache(PrivateMessageTypes);
		}

	}
}
