// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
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

namespace SimDtmFdt3
{
    /// <summary>
    /// The stand-in FDT 3 DTM, for its two device types:
    /// the communication DTM (SimBus3, root of a topology): its channel "SimBus" is the simulated bus, open while the
    /// DTM is online;
    /// the device (SimDevice3): it keeps the device's parameters in its parameter store (the frame's data set);
    /// online it is connected to the simulated device at its address through the parent's channel (SimBus
    /// messages; directly when it has no parent), and upload/download copy the parameters from/to the device. It has
    /// one web user interface function (parameterization) and a parameter report (SimReporting).
    /// </summary>
    public sealed class SimDtm : IDtm3, IDtmInformation, IFunction, IOnlineOperation, INetworkData, IDtmUiManagement, IChannels
    {
        private readonly SimParameterStore store = new SimParameterStore();
        private readonly List<Guid> openUserInterfaces = new List<Guid>();
        private readonly SimUiMessaging uiMessaging;
        private readonly SimReporting reporting;
        private AddressInfo addressInfo;
        private IFrame frame;
        private ICommunicationChannelProxy parentChannel;
        private OnlineState onlineState = OnlineState.Offline;
        private FdtList<BusCategory> activeProtocols;
        private Guid typeId = SimDtmFdt3Ids.DeviceTypeId;
        private SimBusChannel busChannel;
        private Guid communicationReference;
        private IDataset dataset;

        public SimDtm()
        {
            uiMessaging = new SimUiMessaging(store, () => ConnectedDevice);
            reporting = new SimReporting(this);
        }

        public event ActiveTypeChangedEventHandler ActiveTypeChanged;
        public event OnlineStateChangedEventHandler OnlineStateChanged;
        public event DeviceTypeCheckFinishedEventHandler DeviceTypeCheckFinished;
        public event DeviceStatusChangedEventHandler DeviceStatusChanged;
        public event FunctionsChangedEventHandler FunctionsChanged;
        public event AddressInfoChangedEventHandler AddressInfoChanged;
        public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;
        public event ChannelsChangedEventHandler ChannelsChanged;

        /// <summary>The device type the DTM is (SimDtmFdt3Ids.DeviceTypeId or GatewayTypeId).</summary>
        public Guid TypeId => typeId;

        public bool IsCommunicationDtm => typeId == SimDtmFdt3Ids.GatewayTypeId;

        /// <summary>Whether the DTM is online.</summary>
        public bool IsOnline => onlineState == OnlineState.Connected;

        /// <summary>The simulated bus of the communication DTM (null for the device).</summary>
        internal SimBusChannel BusChannel => IsCommunicationDtm ? (busChannel ?? (busChannel = new SimBusChannel(() => IsOnline))) : null;

        /// <summary>Whether the device is connected through its parent's channel (not directly).</summary>
        public bool ConnectedThroughParentChannel => communicationReference != Guid.Empty;

        /// <summary>Where the DTM is installed (from Init).</summary>
        public string DtmRootPath { get; private set; }

        public string DtmInitData { get; private set; }

        public UserInfo UserInfo { get; private set; }

        /// <summary>The parameter store (the tests read it).</summary>
        public SimParameterStore ParameterStore => store;

        /// <summary>The simulated device the DTM is connected to (null offline).</summary>
        public SimDevice ConnectedDevice { get; private set; }

        /// <summary>The user interfaces the frame registered (invoke ids).</summary>
        public IReadOnlyList<Guid> OpenUserInterfaces
        {
            get
            {
                lock (openUserInterfaces)
                {
                    return openUserInterfaces.ToList();
                }
            }
        }

        /// <summary>The stand-in DTMs created in this process (so tests can find the instance the frame runs).</summary>
        public static IReadOnlyList<SimDtm> Instances
        {
            get
            {
                lock (AllInstances)
                {
                    return AllInstances.ToList();
                }
            }
        }

        private static readonly List<SimDtm> AllInstances = new List<SimDtm>();

        #region IDtm3

        public IDtmInformation DtmInformation => this;
        public IDtmUiMessaging DtmUiMessaging => uiMessaging;
        public IHardwareInformation HardwareInformation => null;
        public IOnlineOperation OnlineOperations => IsCommunicationDtm ? null : this;
        public IChannels Channels => IsCommunicationDtm ? this : null;
        public IDeviceData DeviceData => null;
        public IInstanceData InstanceData => null;
        public IFunction Functions => this;
        public ICommandFunction CommandFunction => null;
        public INetworkData NetworkData => IsCommunicationDtm ? null : this;
        public IProcessData ProcessData => null;
        public IProcessImage ProcessImage => null;
        public IChildDtmEvents ChildDtmEvents => null;
        public IComparison Comparison => null;
        public IReporting Reporting => IsCommunicationDtm ? null : reporting;
        public INetworkInfoValidation NetworkInfoValidation => null;
        public IPorts Ports => null;
        public IDtmMessaging DtmMessaging => null;
        public IInstanceCustomConfiguration InstanceCustomConfiguration => null;
        public IDeviceCustomConfiguration DeviceCustomConfiguration => null;
        public IDtmUiManagement DtmUiManagement => this;
        public Version FdtVersion => new Version(3, 0, 0, 0);
        public Guid DtmSystemTag { get; private set; }
        public string DtmSystemGuiLabel { get; set; }
        public TraceEventType TraceLevel { get; set; }

        public void Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, UserInfo userInfo, IFrame frame)
        {
            DtmRootPath = dtmRootPath;
            DtmInitData = dtmInitData;
            DtmSystemTag = dtmSystemTag;
            UserInfo = userInfo;
            this.frame = frame;
            lock (AllInstances)
            {
                AllInstances.Add(this);
            }

            Trace("Init " + dtmSystemTag);
        }

        /// <summary>A new instance of a device type: the default parameters and a free address (device).</summary>
        public void InitData(Guid typeId, IDataset dataset)
        {
            if (typeId != SimDtmFdt3Ids.DeviceTypeId && typeId != SimDtmFdt3Ids.GatewayTypeId)
            {
                throw new FdtDeviceTypeNotSupportedException("The DTM does not handle the device type " + typeId + ".");
            }

            this.typeId = typeId;
            this.dataset = dataset;
            if (dataset != null)
            {
                dataset.FormatId = SimDtmFdt3Ids.DatasetFormatId;
            }

            store.Attach(dataset);
            store.SaveType(typeId);
            if (!IsCommunicationDtm)
            {
                store.InitDefaults();
                addressInfo = CreateAddressInfo(FreeAddress());
                store.SaveAddress(Address);
            }
        }

        public void LoadData(IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
        {
            this.dataset = dataset;
            store.Attach(dataset);
            typeId = store.LoadType() ?? typeId;
            store.Load();
            if (!IsCommunicationDtm)
            {
                addressInfo = CreateAddressInfo(store.LoadAddress() ?? Address);
            }
        }

        public void LoadData(Guid newTypeId, IDataset dataset)
        {
            LoadData(dataset, false, null);
        }

        public IAsyncResult BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(() => progress?.Invoke(new ProgressInfo(100), asyncState), callback, asyncState);
        }

        public void EndConfiguration(IAsyncResult asyncResult)
        {
            SimAsyncResult.End<object>(asyncResult);
        }

        public void Run()
        {
            Trace("Run");
        }

        /// <summary>
        /// Online. The communication DTM opens the simulated bus (its channel); the device connects to the simulated
        /// device at its address through the parent's channel (directly when it has no parent).
        /// </summary>
        public void EnableCommunication2(ICommunicationChannelProxy parentCommunicationChannel, ConnectMode onlineConnectMode, DeviceTypeCheckMode deviceTypeCheckMode)
        {
            parentChannel = parentCommunicationChannel;
            SetOnlineState(OnlineState.Connecting);
            if (!IsCommunicationDtm)
            {
                ICommunication communication = parentChannel?.Communication;
                if (communication != null)
                {
                    IAsyncResult connecting = communication.BeginConnect(new SimBusConnectRequest { Address = Address }, null, null, null, null);
                    communicationReference = communication.EndConnect(connecting).CommunicationReference;
                }

                ConnectedDevice = SimDevice.GetDevice(Address);
                DeviceTypeCheckFinished?.Invoke(DtmSystemTag, new DeviceTypeCheckResult());
            }

            SetOnlineState(OnlineState.Connected);
            Trace("online" + (IsCommunicationDtm ? " (simulated bus open)" : " at address " + Address + (ConnectedThroughParentChannel ? " through the parent's channel" : " (no parent channel)")));
        }

        public void DisableCommunication()
        {
            ConnectedDevice = null;
            parentChannel = null;
            communicationReference = Guid.Empty;
            SetOnlineState(OnlineState.Offline);
        }

        public IAsyncResult BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(() =>
            {
                SetOnlineState(OnlineState.Disconnecting);
                ICommunication communication = parentChannel?.Communication;
                if (communication != null && communicationReference != Guid.Empty)
                {
                    communication.EndDisconnect(communication.BeginDisconnect(new DisconnectRequest { CommunicationReference = communicationReference }, null, null, null));
                }

                progress?.Invoke(new ProgressInfo(100) { Message = "disconnected" }, asyncState);
            }, callback, asyncState);
        }

        public void EndStopCommunication(IAsyncResult asyncResult)
        {
            SimAsyncResult.End<object>(asyncResult);
        }

        public IAsyncResult BeginRelease(bool deleteInstance, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(() =>
            {
                lock (AllInstances)
                {
                    AllInstances.Remove(this);
                }

                frame = null;
            }, callback, asyncState);
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            SimAsyncResult.End<object>(asyncResult);
        }

        public IDtmRoleAccess GetDtmRoleAccess(Guid roleId)
        {
            return null;
        }

        #endregion

        #region IDtmInformation

        public DtmInfo GetDtmInfo()
        {
            return new SimDtmInfoBuilder().GetDtmInfo();
        }

        public IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ => SimDtmTypes.CreateSupportedTypes(), callback, asyncState);
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<FdtList<TypeInfo>>(asyncResult);
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            return new SimDtmInfoBuilder().GetDeviceIdentInfo(typeId, busCategory);
        }

        public Icon GetFdtIcon(string id)
        {
            return null;
        }

        public Bitmap GetFdtBitmap(string id)
        {
            return null;
        }

        #endregion

        #region IFunction

        public FunctionInfo FunctionInfo => IsCommunicationDtm ? new FunctionInfo { FunctionItems = new FdtList<FunctionItem>() } : new FunctionInfo
        {
            FunctionItems = new FdtList<FunctionItem>
            {
                new UiFunction
                {
                    FunctionId = SimDtmFdt3Ids.ParameterUiFunctionId,
                    Label = "Parameterization",
                    Enabled = true,
                    ApplicationId = Fdt.Dtm.Functions.ApplicationId.configure,
                },
            },
            DefaultFunctionId = SimDtmFdt3Ids.ParameterUiFunctionId,
        };

        #endregion

        #region IOnlineOperation (upload = read from the device into the store, download = write the store to it)

        public SupportedTransfer SupportedTransfers => SupportedTransfer.Upload | SupportedTransfer.Download;

        public IAsyncResult BeginReadDataFromDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(operation =>
            {
                IDictionary<string, string> values = ReadDevice();
                if (!operation.IsCancelled)
                {
                    store.SetAll(values);
                }

                progress?.Invoke(new ProgressInfo(100) { Message = "uploaded " + values.Count + " parameters" }, asyncState);
                return null;
            }, callback, asyncState);
        }

        public void CancelReadDataFromDevice(IAsyncResult asyncResult)
        {
            (asyncResult as SimAsyncResult)?.Cancel();
        }

        public void EndReadDataFromDevice(IAsyncResult asyncResult)
        {
            SimAsyncResult.End<object>(asyncResult);
        }

        public IAsyncResult BeginWriteDataToDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(operation =>
            {
                IDictionary<string, string> values = store.GetAll();
                if (!operation.IsCancelled)
                {
                    WriteDevice(values);
                }

                progress?.Invoke(new ProgressInfo(100) { Message = "downloaded " + values.Count + " parameters" }, asyncState);
                return null;
            }, callback, asyncState);
        }

        public void CancelWriteDataToDevice(IAsyncResult asyncResult)
        {
            (asyncResult as SimAsyncResult)?.Cancel();
        }

        public void EndWriteDataToDevice(IAsyncResult asyncResult)
        {
            SimAsyncResult.End<object>(asyncResult);
        }

        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ => new DeviceStatus { StatusText = RequireConnectedDevice().ToString() }, callback, asyncState);
        }

        public DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<DeviceStatus>(asyncResult);
        }

        #endregion

        #region INetworkData

        public FdtList<BusCategory> ActiveProtocols
        {
            get
            {
                return activeProtocols ?? new FdtList<BusCategory>
                {
                    new BusCategory(SimDtmFdt3Ids.SimBusProtocolId, SimDtmFdt3Ids.SimBusProtocolName, BusCategory.CategoryType.Slave),
                };
            }

            set
            {
                activeProtocols = value;
            }
        }

        public string Address
        {
            get
            {
                var deviceAddress = addressInfo?.DeviceAddresses?.FirstOrDefault();
                return deviceAddress?.Address ?? SimDtmFdt3Ids.DefaultAddress;
            }
        }

        public AddressInfo GetAddressInfo(Guid protocolId)
        {
            return protocolId == SimDtmFdt3Ids.SimBusProtocolId ? addressInfo?.Clone() : null;
        }

        public void SetAddressInfo(AddressInfo deviceAddresses)
        {
            if (deviceAddresses == null || deviceAddresses.ProtocolId != SimDtmFdt3Ids.SimBusProtocolId)
            {
                throw new FdtInvalidValueException("The DTM has an address on the simulated bus only.");
            }

            addressInfo = deviceAddresses.Clone();
            store.SaveAddress(Address);
            AddressInfoChanged?.Invoke(DtmSystemTag, deviceAddresses.ProtocolId, new FdtList<IdReference>());
        }

        public NetworkDataInfo GetNetworkDataInfo(Guid protocolId)
        {
            return null;
        }

        public void SetNetworkData(NetworkData networkData)
        {
        }

        #endregion

        #region IChannels (communication DTM)

        public CommunicationChannelInfo CommunicationChannelInfos => new CommunicationChannelInfo
        {
            ChannelItems = new FdtList<ChannelItem>
            {
                new CommunicationChannelItem { Id = SimDtmFdt3Ids.SimBusChannelId, Label = SimDtmFdt3Ids.SimBusProtocolName },
            },
        };

        public IEnumerable<KeyValuePair<string, ICommunicationChannel>> CommunicationChannels
        {
            get
            {
                yield return new KeyValuePair<string, ICommunicationChannel>(SimDtmFdt3Ids.SimBusChannelId, BusChannel);
            }
        }

        #endregion

        #region IDtmUiManagement

        public void RegisterUserInterface(int functionId, Guid invokeId)
        {
            lock (openUserInterfaces)
            {
                openUserInterfaces.Add(invokeId);
            }
        }

        public void UnregisterUserInterface(Guid invokeId)
        {
            lock (openUserInterfaces)
            {
                openUserInterfaces.Remove(invokeId);
            }
        }

        #endregion

        private static AddressInfo CreateAddressInfo(string address)
        {
            return new AddressInfo
            {
                ProtocolId = SimDtmFdt3Ids.SimBusProtocolId,
                DeviceAddresses = new FdtList<DeviceAddress> { new DeviceAddress { Id = 0, Address = address } },
            };
        }

        /// <summary>A new device's address: the lowest from 1 on that no other device DTM of this process (not released) has.</summary>
        private string FreeAddress()
        {
            var used = Instances.Where(d => d != this && d.addressInfo != null).Select(d => d.Address).ToList();
            int address = 1;
            while (used.Contains(address.ToString(CultureInfo.InvariantCulture)))
            {
                address++;
            }

            return address.ToString(CultureInfo.InvariantCulture);
        }

        private SimDevice RequireConnectedDevice()
        {
            return ConnectedDevice ?? throw new FdtInvalidStateException("The DTM is not online.");
        }

        /// <summary>The device's parameters: a SimBus READ through the parent's channel (or directly).</summary>
        private IDictionary<string, string> ReadDevice()
        {
            SimDevice device = RequireConnectedDevice();
            if (!ConnectedThroughParentChannel)
            {
                return device.ReadAll();
            }

            ICommunication communication = parentChannel.Communication;
            FdtList<TransactionResponse> responses = communication.EndCommunicationRequest(
                communication.BeginCommunicationRequest(new FdtList<TransactionRequest> { SimBusMessages.ReadRequest() }, communicationReference, null, null, null));
            return SimBusMessages.Parse(System.Text.Encoding.UTF8.GetString(responses.Single().Data));
        }

        /// <summary>Sets the device's parameters: a SimBus WRITE through the parent's channel (or directly).</summary>
        private void WriteDevice(IDictionary<string, string> values)
        {
            SimDevice device = RequireConnectedDevice();
            if (!ConnectedThroughParentChannel)
            {
                device.WriteAll(values);
                return;
            }

            ICommunication communication = parentChannel.Communication;
            communication.EndCommunicationRequest(
                communication.BeginCommunicationRequest(new FdtList<TransactionRequest> { SimBusMessages.WriteRequest(values) }, communicationReference, null, null, null));
        }

        private void SetOnlineState(OnlineState newState)
        {
            onlineState = newState;
            OnlineStateChanged?.Invoke(DtmSystemTag, newState, null);
        }

        private void Trace(string message)
        {
            try
            {
                frame?.Trace?.TraceEvent(TraceEventType.Information, "SimDtmFdt3", message);
            }
            catch (Exception)
            {
                // tracing never breaks the DTM
            }
        }
    }
}
