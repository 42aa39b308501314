// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;

namespace SimDtmFdt3
{
    /// <summary>Connect request of the simulated bus: the address of the device to connect to.</summary>
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SimBusConnectRequest : ConnectRequest
    {
        [DataMember]
        public string Address { get; set; }
    }

    /// <summary>
    /// The messages of the simulated bus (UTF-8 text in TransactionRequest/TransactionResponse.Data):
    /// "READ" answers all parameters of the device ("name=value" lines), "WRITE" followed by "name=value" lines sets
    /// them and answers "OK".
    /// </summary>
    public static class SimBusMessages
    {
        public const string Read = "READ";
        public const string Write = "WRITE";

        public static TransactionRequest ReadRequest()
        {
            return new TransactionRequest { Data = Encoding.UTF8.GetBytes(Read) };
        }

        public static TransactionRequest WriteRequest(IDictionary<string, string> values)
        {
            return new TransactionRequest { Data = Encoding.UTF8.GetBytes(Write + "\n" + Format(values)) };
        }

        public static string Format(IDictionary<string, string> values)
        {
            return string.Join("\n", values.Select(p => p.Key + "=" + p.Value));
        }

        public static Dictionary<string, string> Parse(string text)
        {
            var values = new Dictionary<string, string>(StringComparer.Ordinal);
            foreach (string line in (text ?? string.Empty).Split('\n'))
            {
                int separator = line.IndexOf('=');
                if (separator > 0)
                {
                    values[line.Substring(0, separator)] = line.Substring(separator + 1);
                }
            }

            return values;
        }
    }

    /// <summary>
    /// The communication channel of the communication DTM: the simulated bus. Its children connect to the simulated
    /// device at their address and exchange SimBus messages with it; the channel checks which DTMs may be added.
    /// </summary>
    internal sealed class SimBusChannel : ICommunicationChannel, ICommunication, IScanning, ISubTopology
    {
        private readonly Dictionary<Guid, SimDevice> connections = new Dictionary<Guid, SimDevice>();
        private readonly Func<bool> isOnline;

        public SimBusChannel(Func<bool> isOnline)
        {
            this.isOnline = isOnline;
        }

        public ICommunication Communication => this;
        public ISubscription Subscription => null;
        public IScanning Scanning => this;
        public ISubTopology SubTopology => this;

        public FdtList<BusCategory> SupportedProtocols => new FdtList<BusCategory>
        {
            new BusCategory(SimDtmFdt3Ids.SimBusProtocolId, SimDtmFdt3Ids.SimBusProtocolName, BusCategory.CategoryType.Master),
        };

        /// <summary>The devices connected through the channel (communication reference, device).</summary>
        public int ConnectionCount
        {
            get
            {
                lock (connections)
                {
                    return connections.Count;
                }
            }
        }

        #region ICommunication

        public IAsyncResult BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ =>
            {
                RequireOnline();
                string address = (request as SimBusConnectRequest)?.Address ?? SimDtmFdt3Ids.DefaultAddress;
                var reference = Guid.NewGuid();
                lock (connections)
                {
                    connections.Add(reference, SimDevice.GetDevice(address));
                }

                return new ConnectResponse { CommunicationReference = reference };
            }, callback, asyncState);
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            (asyncResult as SimAsyncResult)?.Cancel();
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<ConnectResponse>(asyncResult);
        }

        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ =>
            {
                RequireOnline();
                SimDevice device;
                lock (connections)
                {
                    if (!connections.TryGetValue(communicationReference, out device))
                    {
                        throw new FdtCommunicationErrorException("Not connected (communication reference " + communicationReference + ").");
                    }
                }

                var responses = new FdtList<TransactionResponse>();
                foreach (TransactionRequest transaction in request ?? new FdtList<TransactionRequest>())
                {
                    string text = Encoding.UTF8.GetString(transaction.Data ?? new byte[0]);
                    string answer;
                    if (text == SimBusMessages.Read)
                    {
                        answer = SimBusMessages.Format(device.ReadAll());
                    }
                    else if (text.StartsWith(SimBusMessages.Write, StringComparison.Ordinal))
                    {
                        device.WriteAll(SimBusMessages.Parse(text.Substring(SimBusMessages.Write.Length)));
                        answer = "OK";
                    }
                    else
                    {
                        throw new FdtCommunicationErrorException("Unknown SimBus message: " + text);
                    }

                    responses.Add(new TransactionResponse { Data = Encoding.UTF8.GetBytes(answer) });
                }

                return responses;
            }, callback, asyncState);
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            (asyncResult as SimAsyncResult)?.Cancel();
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<FdtList<TransactionResponse>>(asyncResult);
        }

        public IAsyncResult BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ =>
            {
                lock (connections)
                {
                    connections.Remove(request?.CommunicationReference ?? Guid.Empty);
                }

                return new DisconnectResponse();
            }, callback, asyncState);
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<DisconnectResponse>(asyncResult);
        }

        #endregion

        #region IScanning (the devices the simulated bus has)

        public IAsyncResult BeginScanRequest(ScanRequest request, ProgressCallback<FdtList<DeviceScanInfo>> progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ =>
            {
                RequireOnline();
                return new FdtList<DeviceScanInfo>(SimDevice.All.Select(d => new DeviceScanInfo { ProtocolId = SimDtmFdt3Ids.SimBusProtocolId }));
            }, callback, asyncState);
        }

        public void CancelScanRequest(IAsyncResult asyncResult)
        {
            (asyncResult as SimAsyncResult)?.Cancel();
        }

        public FdtList<DeviceScanInfo> EndScanRequest(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<FdtList<DeviceScanInfo>>(asyncResult);
        }

        #endregion

        #region ISubTopology (any SimDevice3 may be added, moved, removed)

        public IAsyncResult BeginValidateAddChild(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ => typeInfo == null || typeInfo.Id == SimDtmFdt3Ids.DeviceTypeId, callback, asyncState);
        }

        public bool EndValidateAddChild(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<bool>(asyncResult);
        }

        public IAsyncResult BeginValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ => true, callback, asyncState);
        }

        public bool EndValidateRepositionChild(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<bool>(asyncResult);
        }

        public IAsyncResult BeginChildAdded(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(() => { }, callback, asyncState);
        }

        public void EndChildAdded(IAsyncResult asyncResult)
        {
            SimAsyncResult.End<object>(asyncResult);
        }

        public IAsyncResult BeginChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(() => { }, callback, asyncState);
        }

        public void EndChildRepositioned(IAsyncResult asyncResult)
        {
            SimAsyncResult.End<object>(asyncResult);
        }

        public IAsyncResult BeginValidateRemoveChild(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ => true, callback, asyncState);
        }

        public bool EndValidateRemoveChild(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<bool>(asyncResult);
        }

        public IAsyncResult BeginChildRemoved(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(() => { }, callback, asyncState);
        }

        public void EndChildRemoved(IAsyncResult asyncResult)
        {
            SimAsyncResult.End<object>(asyncResult);
        }

        /// <summary>The children keep the addresses they have (each address is accepted).</summary>
        public IAsyncResult BeginSetChildrenAddresses(FdtList<DeviceAddressInfo> addressList, SetDeviceAddressMethod setAddressMode, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ => addressList, callback, asyncState);
        }

        public FdtList<DeviceAddressInfo> EndSetChildrenAddresses(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<FdtList<DeviceAddressInfo>>(asyncResult);
        }

        #endregion

        private void RequireOnline()
        {
            if (!isOnline())
            {
                throw new FdtInvalidStateException("The communication DTM is not online.");
            }
        }
    }
}
