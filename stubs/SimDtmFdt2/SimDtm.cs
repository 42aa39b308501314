// Stand-in FDT 2 DTM: the DTM (IDtm) of the simulated device.
using System;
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
    /// A device DTM for the simulated transmitter: device data access and one channel to the
    /// device. It goes online with EnableCommunication and offline with DisableCommunication.
    /// The FDT interfaces it does not offer are null.
    /// </summary>
    public sealed class SimDtm : IDtm
    {
        private readonly SimDevice _device = new SimDevice();
        private readonly SimDeviceData _deviceData;
        private readonly SimChannels _channels;
        private OnlineState _onlineState = OnlineState.Offline;

        public SimDtm()
        {
            _deviceData = new SimDeviceData(this);
            _channels = new SimChannels(_device);
        }

        public event ActiveTypeChangedEventHandler ActiveTypeChanged;

        public event OnlineStateChangedEventHandler OnlineStateChanged;

        public event DeviceTypeCheckFinishedEventHandler DeviceTypeCheckFinished;

        public event CommunicationInProgressChangedEventHandler CommunicationInProgressChanged;

        public SimDevice Device
        {
            get { return _device; }
        }

        public string DtmRootPath { get; private set; }

        public IDtmInformation DtmInformation
        {
            get { return new SimDtmInfoBuilder(); }
        }

        public IDtmUiMessaging DtmUiMessaging { get { return null; } }

        public IHardwareInformation HardwareInformation { get { return null; } }

        public IOnlineOperation OnlineOperations { get { return null; } }

        public IChannels Channels
        {
            get { return _channels; }
        }

        public IDeviceData DeviceData
        {
            get { return _deviceData; }
        }

        public IInstanceData InstanceData { get { return null; } }

        public IFunction Functions { get { return null; } }

        public ICommandFunction CommandFunction { get { return null; } }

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
        }

        public void InitData(Guid typeId, IDataset dataset)
        {
            ActiveType = SimDtmInfoBuilder.CreateDeviceType();
        }

        public void LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
        {
            ActiveType = SimDtmInfoBuilder.CreateDeviceType();
        }

        public void LoadData(Guid newTypeId, IDataset dataset)
        {
            ActiveType = SimDtmInfoBuilder.CreateDeviceType();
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
            return SimAsyncResult<object>.Start(operation => null, callback, asyncState);
        }

        public void EndStopCommunication(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IAsyncResult BeginRelease(bool deleteInstance, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(operation => null, callback, asyncState);
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IDtmRoleAccess GetDtmRoleAccess(Guid roleId)
        {
            return null;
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
