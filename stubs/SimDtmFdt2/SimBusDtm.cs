// Stand-in FDT 2 DTM: the communication DTM (IDtm) of the simulated bus.
using System;
using System.Collections.Generic;
using Fdt;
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
    /// The communication DTM of the simulated bus: one channel, "SimBus", through which the device
    /// DTMs below it reach their devices while it is online, and a command function that adds a
    /// device DTM below it (<see cref="SimBusFunctions"/>). It keeps no data of its own.
    /// The FDT interfaces it does not offer are null.
    /// </summary>
    public sealed class SimBusDtm : IDtm
    {
        private static readonly List<SimBusDtm> Running = new List<SimBusDtm>();
        private readonly SimBusChannel _channel;
        private readonly SimBusChannels _channels;
        private readonly SimBusFunctions _functions;
        private OnlineState _onlineState = OnlineState.Offline;

        public SimBusDtm()
        {
            _channel = new SimBusChannel(() => _onlineState == OnlineState.Online);
            _channels = new SimBusChannels(_channel);
            _functions = new SimBusFunctions(this);
        }

        public event ActiveTypeChangedEventHandler ActiveTypeChanged;

        public event OnlineStateChangedEventHandler OnlineStateChanged;

        public event DeviceTypeCheckFinishedEventHandler DeviceTypeCheckFinished;

        public event CommunicationInProgressChangedEventHandler CommunicationInProgressChanged;

        /// <summary>The communication DTMs of this process between Init and release.</summary>
        public static IList<SimBusDtm> Instances
        {
            get
            {
                lock (Running)
                {
                    return Running.ToArray();
                }
            }
        }

        public SimBusChannel Channel
        {
            get { return _channel; }
        }

        public OnlineState OnlineState
        {
            get { return _onlineState; }
        }

        public string DtmRootPath { get; private set; }

        /// <summary>The frame the DTM was initialized with.</summary>
        public IFrame Frame { get; private set; }

        public IDtmInformation DtmInformation
        {
            get { return new SimBusDtmInfoBuilder(); }
        }

        public IDtmUiMessaging DtmUiMessaging { get { return null; } }

        public IHardwareInformation HardwareInformation { get { return null; } }

        public IOnlineOperation OnlineOperations { get { return null; } }

        public IChannels Channels
        {
            get { return _channels; }
        }

        public IDeviceData DeviceData { get { return null; } }

        public IInstanceData InstanceData { get { return null; } }

        public IFunction Functions
        {
            get { return _functions; }
        }

        public ICommandFunction CommandFunction
        {
            get { return _functions; }
        }

        public INetworkData NetworkData { get { return null; } }

        public IProcessData ProcessData { get { return null; } }

        public IProcessImage ProcessImage { get { return null; } }

        public IChildDtmEvents ChildDtmEvents { get { return null; } }

        public IComparison Comparison { get { return null; } }

        public IReporting Reporting { get { return null; } }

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
            Frame = frame;
            lock (Running)
            {
                Running.Add(this);
            }
        }

        public void InitData(Guid typeId, IDataset dataset)
        {
            SetType(typeId);
        }

        public void LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
        {
            ActiveType = SimBusDtmInfoBuilder.CreateBusMasterType();
        }

        public void LoadData(Guid newTypeId, IDataset dataset)
        {
            SetType(newTypeId);
        }

        public IAsyncResult BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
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
            SetOnlineState(OnlineState.Online);
        }

        public void DisableCommunication()
        {
            SetOnlineState(OnlineState.Offline);
        }

        public IAsyncResult BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(
                operation =>
                {
                    SetOnlineState(OnlineState.Offline);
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

        private void SetType(Guid typeId)
        {
            if (typeId != SimBusDtmInfoBuilder.BusMasterTypeId)
            {
                throw new FdtDeviceTypeNotSupportedException("Unknown device type " + typeId + ".");
            }
            ActiveType = SimBusDtmInfoBuilder.CreateBusMasterType();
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
