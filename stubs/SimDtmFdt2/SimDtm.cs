// Stand-in FDT 2 DTM: the DTM (IDtm) of the simulated device.
using System;
using System.Collections.Generic;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Frame;
using Fdt.Frame.Storage;

namespace SimDtmFdt2
{
    /// <summary>
    /// A device DTM for the simulated transmitter: device data access and one channel to the
    /// device. It goes online with EnableCommunication and offline with DisableCommunication.
    /// In a project (once InitData or LoadData gave it its type and data set) its device sits on
    /// the simulated bus at the DTM's address; the DTM connects to it through its parent's channel
    /// when it goes online, keeps its parameters in the data set (<see cref="SimDtmData"/>),
    /// uploads/downloads them, offers its functions and a report, and no channel of its own.
    /// The FDT interfaces it does not offer are null.
    /// </summary>
    public sealed class SimDtm : IDtm
    {
        private static readonly List<SimDtm> Running = new List<SimDtm>();
        private readonly SimDevice _device = new SimDevice();
        private readonly SimDeviceData _deviceData;
        private readonly SimChannels _channels;
        private readonly SimDtmData _data = new SimDtmData();
        private readonly SimOnlineOperation _onlineOperation;
        private readonly SimFunctions _functions;
        private readonly SimReporting _reporting;
        private readonly SimNetworkData _networkData;
        private readonly SimInstanceData _instanceData;
        private OnlineState _onlineState = OnlineState.Offline;

        public SimDtm()
        {
            _deviceData = new SimDeviceData(this);
            _channels = new SimChannels(_device);
            _onlineOperation = new SimOnlineOperation(this);
            _functions = new SimFunctions(this);
            _reporting = new SimReporting(this);
            _networkData = new SimNetworkData(this);
            _instanceData = new SimInstanceData(this);
        }

        public event ActiveTypeChangedEventHandler ActiveTypeChanged;

        public event OnlineStateChangedEventHandler OnlineStateChanged;

        public event DeviceTypeCheckFinishedEventHandler DeviceTypeCheckFinished;

        public event CommunicationInProgressChangedEventHandler CommunicationInProgressChanged;

        /// <summary>The device DTMs of this process between Init and release.</summary>
        public static IList<SimDtm> Instances
        {
            get
            {
                lock (Running)
                {
                    return Running.ToArray();
                }
            }
        }

        public SimDevice Device
        {
            get { return _device; }
        }

        public SimDtmData Data
        {
            get { return _data; }
        }

        public OnlineState OnlineState
        {
            get { return _onlineState; }
        }

        /// <summary>The communication of the parent's channel the DTM was given when it went online (else null).</summary>
        public ICommunication ParentCommunication { get; private set; }

        /// <summary>The connection to the device through the parent's channel (else null).</summary>
        public Guid? CommunicationReference { get; private set; }

        public string DtmRootPath { get; private set; }

        public IDtmInformation DtmInformation
        {
            get { return new SimDtmInfoBuilder(); }
        }

        public IDtmUiMessaging DtmUiMessaging { get { return null; } }

        public IHardwareInformation HardwareInformation { get { return null; } }

        public IOnlineOperation OnlineOperations
        {
            get { return _onlineOperation; }
        }

        public IChannels Channels
        {
            get { return ActiveType == null ? _channels : null; }
        }

        public IDeviceData DeviceData
        {
            get { return _deviceData; }
        }

        public IInstanceData InstanceData
        {
            get { return _instanceData; }
        }

        public IFunction Functions
        {
            get { return _functions; }
        }

        public ICommandFunction CommandFunction
        {
            get { return _functions; }
        }

        public INetworkData NetworkData
        {
            get { return _networkData; }
        }

        public IProcessData ProcessData { get { return null; } }

        public IProcessImage ProcessImage { get { return null; } }

        public IChildDtmEvents ChildDtmEvents { get { return null; } }

        public IComparison Comparison { get { return null; } }

        public IReporting Reporting
        {
            get { return _reporting; }
        }

        public INetworkInfoValidation NetworkInfoValidation { get { return null; } }

        public IPorts Ports { get { return null; } }

        public IDtmMessaging DtmMessaging { get { return null; } }

        public IInstanceCustomConfiguration InstanceCustomConfiguration { get { return null; } }

        public IDeviceCustomConfiguration DeviceCustomConfiguration { get { return null; } }

        public Version FdtVersion
        {
            get { return new Version(2, 1); }
        }

        public Guid DtmSystemTag { get; private set; }

        public string DtmSystemGuiLabel { get; set; }

        public TypeInfo ActiveType { get; private set; }

        public TraceEventType TraceLevel { get; set; }

        public void Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, UserInfo userInfo, IFrame frame)
        {
            DtmRootPath = dtmRootPath;
            DtmSystemTag = dtmSystemTag;
            lock (Running)
            {
                Running.Add(this);
            }
        }

        public void InitData(Guid typeId, IDataset dataset)
        {
            ActiveType = SimDtmInfoBuilder.CreateDeviceType();
            _data.InitDefaults(dataset);
            // The stub puts its own simulated device on the in-process simulated bus at the stored
            // address, so no field device is looked up.
            SimBus.Attach(_data.Address, _device);
        }

        public void LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
        {
            ActiveType = SimDtmInfoBuilder.CreateDeviceType();
            _data.Load(dataset);
            SimBus.Attach(_data.Address, _device);
        }

        public void LoadData(Guid newTypeId, IDataset dataset)
        {
            ActiveType = SimDtmInfoBuilder.CreateDeviceType();
            _data.Load(dataset);
            SimBus.Attach(_data.Address, _device);
        }

        public IAsyncResult BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // Configuration completes with no result and never calls progress.
            return SimAsyncResult<object>.Start(operation => null, callback, asyncState);
        }

        public void EndConfiguration(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public void Run()
        {
        }

        public void EnableCommunication(ICommunicationChannelProxy parentCommunicationChannel, ConnectMode onlineConnectMode)
        {
            if (parentCommunicationChannel != null && parentCommunicationChannel.Communication != null)
            {
                var communication = parentCommunicationChannel.Communication;
                var request = new SimBusConnectRequest { ProtocolId = SimCommunicationChannel.SimBusProtocolId, Address = _data.Address };
                // EndConnect is called right after BeginConnect, so EnableCommunication waits
                // until the parent channel answers; the message callback passed here takes the DTM
                // offline when the channel drops the connection.
                var response = communication.EndConnect(communication.BeginConnect(request, message => Disconnected(), null, null, null));
                ParentCommunication = communication;
                CommunicationReference = response.CommunicationReference;
            }
            // The state becomes Online even when no parent channel or communication was given, and
            // in that case no connection exists.
            SetOnlineState(OnlineState.Online);
        }

        public void DisableCommunication()
        {
            Disconnect();
            SetOnlineState(OnlineState.Offline);
        }

        public IAsyncResult BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(
                operation =>
                {
                    Disconnect();
                    return null;
                },
                callback,
                asyncState);
        }

        public void EndStopCommunication(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IAsyncResult BeginRelease(bool deleteInstance, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(
                operation =>
                {
                    SimBus.Detach(_data.Address, _device);
                    lock (Running)
                    {
                        Running.Remove(this);
                    }
                    return null;
                },
                callback,
                asyncState);
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IDtmRoleAccess GetDtmRoleAccess(Guid roleId)
        {
            return null;
        }

        /// <summary>Moves the device to another address of the simulated bus.</summary>
        public void MoveTo(string address)
        {
            SimBus.Detach(_data.Address, _device);
            _data.SetAddress(address);
            SimBus.Attach(address, _device);
        }

        private void Disconnect()
        {
            var communication = ParentCommunication;
            var reference = CommunicationReference;
            ParentCommunication = null;
            CommunicationReference = null;
            if (communication != null && reference != null)
            {
                communication.EndDisconnect(communication.BeginDisconnect(new DisconnectRequest { CommunicationReference = reference.Value }, null, null, null));
            }
        }

        /// <summary>The parent's channel dropped the connection.</summary>
        private void Disconnected()
        {
            ParentCommunication = null;
            CommunicationReference = null;
            SetOnlineState(OnlineState.Offline);
        }

        private void SetOnlineState(OnlineState onlineState)
        {
            _onlineState = onlineState;
            if (OnlineStateChanged != null)
            {
                OnlineStateChanged(DtmSystemTag, _onlineState, null);
            }
        }
    }
}
