// Stand-in FDT 2 DTM: the communication channel of the stand-in DTM to its simulated device.
using System;
using System.Collections.Generic;
using System.Text;
using Fdt;
using Fdt.Communication;

namespace SimDtmFdt2
{
    /// <summary>
    /// Passes telegrams to the simulated device. A connection keeps its abort callback, called
    /// when the device drops the connection; a subscription gets each parameter change of the
    /// device as a response "id=value".
    /// </summary>
    public sealed class SimCommunicationChannel : ICommunicationChannel, ICommunication, ISubscription
    {
        public static readonly Guid SimBusProtocolId = new Guid("5D3F1A52-7C0B-4A3E-9C57-2E5B1F0A6D21");

        private const int StepMilliseconds = 10;
        private readonly SimDevice _device;
        private readonly Dictionary<Guid, AbortCallback> _connections = new Dictionary<Guid, AbortCallback>();
        private readonly List<SubscriptionCallback> _subscriptions = new List<SubscriptionCallback>();
        private readonly object _lock = new object();

        public SimCommunicationChannel(SimDevice device)
        {
            _device = device;
            _device.ConnectionLost += HandleConnectionLost;
            _device.ParameterChanged += HandleParameterChanged;
        }

        public ICommunication Communication
        {
            get { return this; }
        }

        public ISubscription Subscription
        {
            get { return this; }
        }

        public IScanning Scanning
        {
            get { return null; }
        }

        public ISubTopology SubTopology
        {
            get { return null; }
        }

        public FdtList<BusCategory> SupportedProtocols
        {
            get { return new FdtList<BusCategory> { new BusCategory(SimBusProtocolId, "SimBus", BusCategory.CategoryType.Supported) }; }
        }

        public IAsyncResult BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<ConnectResponse>.Start(
                operation =>
                {
                    operation.Pause(StepMilliseconds);
                    var reference = Guid.NewGuid();
                    lock (_lock)
                    {
                        _connections.Add(reference, abortCallback);
                    }
                    return new ConnectResponse { CommunicationReference = reference };
                },
                callback,
                asyncState);
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            SimAsyncResult<ConnectResponse>.Cancel(asyncResult);
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            return SimAsyncResult<ConnectResponse>.End(asyncResult);
        }

        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FdtList<TransactionResponse>>.Start(
                operation =>
                {
                    CheckConnected(communicationReference);
                    var responses = new FdtList<TransactionResponse>();
                    foreach (var transaction in request)
                    {
                        operation.Pause(StepMilliseconds);
                        CheckConnected(communicationReference);
                        responses.Add(new TransactionResponse { Data = _device.Execute(transaction.Data) });
                        if (progress != null)
                        {
                            progress(new ProgressInfo<FdtList<TransactionResponse>>(responses.Count * 100 / request.Count, new FdtList<TransactionResponse>(responses)), asyncState);
                        }
                    }
                    return responses;
                },
                callback,
                asyncState);
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            SimAsyncResult<FdtList<TransactionResponse>>.Cancel(asyncResult);
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FdtList<TransactionResponse>>.End(asyncResult);
        }

        public IAsyncResult BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<DisconnectResponse>.Start(
                operation =>
                {
                    lock (_lock)
                    {
                        _connections.Remove(request.CommunicationReference);
                    }
                    return new DisconnectResponse();
                },
                callback,
                asyncState);
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            return SimAsyncResult<DisconnectResponse>.End(asyncResult);
        }

        public IAsyncResult BeginSubscriptionInitialization(SubscribeRequest request, ProgressCallback progress, SubscriptionCallback subscriptionCallback, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<SubscribeResponse>.Start(
                operation =>
                {
                    lock (_lock)
                    {
                        _subscriptions.Add(subscriptionCallback);
                    }
                    return new SubscribeResponse();
                },
                callback,
                asyncState);
        }

        public SubscribeResponse EndSubscriptionInitialization(IAsyncResult asyncResult)
        {
            return SimAsyncResult<SubscribeResponse>.End(asyncResult);
        }

        public IAsyncResult BeginSubscriptionTermination(UnsubscribeRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<UnsubscribeResponse>.Start(
                operation =>
                {
                    lock (_lock)
                    {
                        _subscriptions.Clear();
                    }
                    return new UnsubscribeResponse();
                },
                callback,
                asyncState);
        }

        public UnsubscribeResponse EndSubscriptionTermination(IAsyncResult asyncResult)
        {
            return SimAsyncResult<UnsubscribeResponse>.End(asyncResult);
        }

        private void CheckConnected(Guid communicationReference)
        {
            lock (_lock)
            {
                if (!_connections.ContainsKey(communicationReference))
                {
                    throw new FdtConnectionAbortedException("No connection " + communicationReference + ".");
                }
            }
        }

        private void HandleConnectionLost(string reason)
        {
            List<AbortCallback> abortCallbacks;
            lock (_lock)
            {
                abortCallbacks = new List<AbortCallback>(_connections.Values);
                _connections.Clear();
            }
            foreach (var abortCallback in abortCallbacks)
            {
                if (abortCallback != null)
                {
                    abortCallback(new AbortMessage { CommunicationError = new CommunicationError { ErrorDescriptor = reason } });
                }
            }
        }

        private void HandleParameterChanged(string id, string value)
        {
            List<SubscriptionCallback> subscriptions;
            lock (_lock)
            {
                subscriptions = new List<SubscriptionCallback>(_subscriptions);
            }
            foreach (var subscription in subscriptions)
            {
                subscription(new TransactionResponse { Data = Encoding.UTF8.GetBytes(id + "=" + value) });
            }
        }
    }
}
