/*
 * Wraps a DTM's UI messaging for a web user interface. The constructor subscribes to the
 * messaging's events at once: it turns event messages and committed subsets into arrays and passes
 * transaction start and close straight on. Each BeginSendMessagesJson call records the request id
 * under its async result, and EndSendMessagesJson takes the id back out to label the response, so
 * both calls must use the same async result.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using Fdt.Fits;

namespace MelmeNix.Runtime.Utilities.Fdt3.Ui
{
    /// <summary>
    /// Offers the UI messaging of a DTM that has no JSON form to a web user interface: requests carry the DTM's
    /// request messages as their parameters, answers carry its response messages as their result, and the DTM's
    /// events are forwarded as web UI messages.
    /// </summary>
    internal sealed class DtmUiMessagingJson : IDtmUiMessagingJson
    {
        private readonly IDtmUiMessaging _messaging;
        private readonly Dictionary<IAsyncResult, string> _requestIds = new Dictionary<IAsyncResult, string>();

        public DtmUiMessagingJson(IDtmUiMessaging messaging)
        {
            _messaging = messaging ?? throw new ArgumentNullException(nameof(messaging));
            _messaging.DtmSpecificEventOccured += OnDtmSpecificEventOccured;
            _messaging.TransactionStarted += () => TransactionStarted?.Invoke();
            _messaging.TransactionCommitted += OnTransactionCommitted;
            _messaging.TransactionClosed += () => TransactionClosed?.Invoke();
        }

        public event Action<DtmWebUiMessage[]> DtmSpecificEventOccuredJson;

        public event TransactionStartedEventHandler TransactionStarted;

        public event Action<FdtFitsDataSubSetInfo[]> TransactionCommittedJson;

        public event TransactionClosedEventHandler TransactionClosed;

        public IAsyncResult BeginSendMessagesJson(FdtFitsRequest request, AsyncCallback callback, object asyncState)
        {
            // The params may be a list of request messages or a single message; a single message
            // is put into a new list, and anything else sends an empty list.
            var requests = request.@params as FdtList<DtmRequestMessage> ?? new FdtList<DtmRequestMessage>();
            if (request.@params is DtmRequestMessage single)
            {
                requests.Add(single);
            }

            lock (_requestIds)
            {
                // Beginning the send and recording the id share the lock, so an end called from
                // another thread waits until the id is stored.
                var asyncResult = _messaging.BeginSendMessages(requests, null, callback, asyncState);
                _requestIds[asyncResult] = request.id;
                return asyncResult;
            }
        }

        public FdtFitsResponse EndSendMessagesJson(IAsyncResult asyncResult)
        {
            string id;
            lock (_requestIds)
            {
                // An unknown async result gives a response with a null id.
                _requestIds.TryGetValue(asyncResult, out id);
                _requestIds.Remove(asyncResult);
            }

            return new FdtFitsResponse { id = id, result = _messaging.EndSendMessages(asyncResult) };
        }

        public void CancelSendMessagesJson(IAsyncResult asyncResult)
        {
            _messaging.CancelSendMessages(asyncResult);
        }

        private void OnDtmSpecificEventOccured(FdtList<DtmEventMessage> eventMessages)
        {
            // Each event's runtime type name becomes the message type; a null list gives an empty
            // array.
            var messages = (eventMessages ?? new FdtList<DtmEventMessage>())
                .Select(m => new DtmWebUiMessage { messageType = m.GetType().Name, messageData = m })
                .ToArray();
            DtmSpecificEventOccuredJson?.Invoke(messages);
        }

        private void OnTransactionCommitted(FdtList<Fdt.Frame.Storage.DataSubsetInfo> subsetsChanged)
        {
            // Each changed subset is sent as its key and the name of its modification action; a
            // null list gives an empty array.
            var items = (subsetsChanged ?? new FdtList<Fdt.Frame.Storage.DataSubsetInfo>())
                .Select(s => new FdtFitsDataSubSetInfo { key = s.Key, descriptor = s.ModificationAction.ToString() })
                .ToArray();
            TransactionCommittedJson?.Invoke(items);
        }
    }
}
