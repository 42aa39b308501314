// Stand-in FDT 2 DTM: the channel of the stand-in communication DTM (the simulated bus).
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;

namespace SimDtmFdt2
{
    /// <summary>
    /// The simulated bus as a communication channel: a child connects to the device at its
    /// address and passes telegrams to it (see <see cref="SimDevice"/>); only while the
    /// communication DTM is online. Only devices of the stand-in device type, or of a type that requires SimBus (such as
    /// an FDT 1.2 device through the interop), may be added below it.
    /// </summary>
    public sealed class SimBusChannel : ICommunicationChannel, ICommunication, ISubTopology
    {
        public const string ChannelId = "SimBus";

        private const int StepMilliseconds = 10;
        private readonly Dictionary<Guid, SimDevice> _connections = new Dictionary<Guid, SimDevice>();
        private readonly List<Guid> _children = new List<Guid>();
        private readonly Func<bool> _isOnline;

        public SimBusChannel(Func<bool> isOnline)
        {
            _isOnline = isOnline;
        }

        public ICommunication Communication
        {
            get { return this; }
        }

        public ISubscription Subscription
        {
            get { return null; }
        }

        public IScanning Scanning
        {
            get { return null; }
        }

        public ISubTopology SubTopology
        {
            get { return this; }
        }

        public FdtList<BusCategory> SupportedProtocols
        {
            get { return new FdtList<BusCategory> { new BusCategory(SimCommunicationChannel.SimBusProtocolId, "SimBus", BusCategory.CategoryType.Supported) }; }
        }

        /// <summary>The system tags of the DTMs added below the channel.</summary>
        public IList<Guid> Children
        {
            get
            {
                lock (_children)
                {
                    return _children.ToArray();
                }
            }
        }

        /// <summary>The number of open connections.</summary>
        public int ConnectionCount
        {
            get
            {
                lock (_connections)
                {
                    return _connections.Count;
                }
            }
        }

        public IAsyncResult BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<ConnectResponse>.Start(
                operation =>
                {
                    operation.Pause(StepMilliseconds);
                    RequireOnline();
                    var address = request is SimBusConnectRequest ? ((SimBusConnectRequest)request).Address : null;
                    var device = SimBus.Find(address);
                    if (device == null)
                    {
                        throw new FdtConnectRefusedException("No device at address '" + address + "'.");
                    }
                    var reference = Guid.NewGuid();
                    lock (_connections)
                    {
                        _connections.Add(reference, device);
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
                    RequireOnline();
                    SimDevice device;
                    lock (_connections)
                    {
                        if (!_connections.TryGetValue(communicationReference, out device))
                        {
                            throw new FdtConnectionAbortedException("No connection " + communicationReference + ".");
                        }
                    }
                    var responses = new FdtList<TransactionResponse>();
                    foreach (var transaction in request)
                    {
                        operation.Pause(StepMilliseconds);
                        responses.Add(new TransactionResponse { Data = device.Execute(transaction.Data) });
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
                    lock (_connections)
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

        public IAsyncResult BeginValidateAddChild(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<bool>.Start(operation => typeInfo != null && (typeInfo.Id == SimDtmInfoBuilder.DeviceTypeId || typeInfo.BusCategories?.Any(c => c.ProtocolId == SimCommunicationChannel.SimBusProtocolId && c.CommunicationType == BusCategory.CategoryType.Required) == true), callback, asyncState);
        }

        public bool EndValidateAddChild(IAsyncResult asyncResult)
        {
            return SimAsyncResult<bool>.End(asyncResult);
        }

        public IAsyncResult BeginValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<bool>.Start(operation => true, callback, asyncState);
        }

        public bool EndValidateRepositionChild(IAsyncResult asyncResult)
        {
            return SimAsyncResult<bool>.End(asyncResult);
        }

        public IAsyncResult BeginChildAdded(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(
                operation =>
                {
                    lock (_children)
                    {
                        _children.Add(dtmSystemTag);
                    }
                    return null;
                },
                callback,
                asyncState);
        }

        public void EndChildAdded(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IAsyncResult BeginChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(operation => null, callback, asyncState);
        }

        public void EndChildRepositioned(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IAsyncResult BeginValidateRemoveChild(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<bool>.Start(operation => true, callback, asyncState);
        }

        public bool EndValidateRemoveChild(IAsyncResult asyncResult)
        {
            return SimAsyncResult<bool>.End(asyncResult);
        }

        public IAsyncResult BeginChildRemoved(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(
                operation =>
                {
                    lock (_children)
                    {
                        _children.Remove(dtmSystemTag);
                    }
                    return null;
                },
                callback,
                asyncState);
        }

        public void EndChildRemoved(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        /// <summary>The children keep the addresses they have.</summary>
        public IAsyncResult BeginSetChildrenAddresses(FdtList<DeviceAddressInfo> addressList, SetDeviceAddressMethod setAddressMode, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FdtList<DeviceAddressInfo>>.Start(operation => addressList, callback, asyncState);
        }

        public FdtList<DeviceAddressInfo> EndSetChildrenAddresses(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FdtList<DeviceAddressInfo>>.End(asyncResult);
        }

        private void RequireOnline()
        {
            if (!_isOnline())
            {
                throw new FdtInvalidStateException("The communication DTM is not online.");
            }
        }
    }
}
