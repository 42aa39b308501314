/*
 * Wraps one FDT2 DTM held by a container behind a proxy, forwarding tag, state, GUI, parameter,
 * scan and report calls to that container and to its DTM object. Init has to run once before most
 * members work: it stores the container, the DTM id, the runtime DTM list and the topology, takes
 * a client reference and subscribes to container events, and Dispose releases these again. Address
 * setting flows from the public SetChildBusAddresses and SetDeviceAddress methods, which find
 * communication channels through the topology, into SetDeviceAddressInternal, which blocks until
 * the channel's sub topology answers and turns per-device results into an exception. Instance data
 * is read and written synchronously, while device data runs asynchronously with Started flags and
 * IAsyncResult fields that the End handlers clear and that CancelDtmDeviceDataOperation checks to
 * decide what to cancel.
 */
namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using Fdt;
    using Fdt.Communication;
    using Fdt.Dtm;
    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.Functions;
    using Fdt.Dtm.IO;
    using Fdt.Dtm.Network;
    using MelmeNix.DtmInterop.FdtAdapter;
    using MelmeNix.DtmRuntime.Fdt2.Resources;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.Utilities.Fdt2;
    using ElveLinException = MelmeNix.Runtime.Exceptions.RuntimeFrameException;

    /// <summary>
    /// Class implementing the device proxy.
    /// </summary>
    internal partial class DtmProxyFdt2 : DtmProxyBase, IFDT2DTMProxy, IDisposable
    {
        #region Fields
        /// <summary>
        /// Lock object used only by Dispose, so that the check of the container and the setting of
        /// the disposed flag happen as one step and a second concurrent Dispose sees the flag.
        /// </summary>
        private readonly object initializedCheckSyncObject = new object();

        /// <summary>
        /// Indicates whether <see cref = "Dispose" /> was called on this instance.
        /// </summary>
        private bool disposed;

        /// <summary>
        /// Reference to the container that manages this DTM.
        /// </summary>
        private IDtmContainerFdt2 dtmContainer;

        /// <summary>
        /// Runtime DTM list passed to Init; SetDeviceAddress uses it to open the parent DTM, and
        /// the string[] overload of SetChildBusAddresses reads FrameHasGui from it.
        /// </summary>
        private IDtmRuntimeDtmList dtmRuntimeDtmList;

        /// <summary>
        /// Runtime topology passed to Init; used to map system tags to nodes and channel ids, to
        /// find the parent channel of this DTM and to take the DTM offline.
        /// </summary>
        private IDtmRuntimeTopology dtmRuntimeTopology;

        /// <summary>
        /// Copied from the container in Init and never reset; while it is null the DTMID getter
        /// throws, so anything that logs or builds exceptions with DTMID depends on Init having
        /// run.
        /// </summary>
        private string dtmID;

        /// <summary>
        /// Created in Init against the container's client references with this proxy as the holder,
        /// and disposed in Dispose.
        /// </summary>
        private ReferenceHolder referenceHolder;

        private bool readDeviceDataStarted;

        private bool readInstanceDataStarted;

        private bool writeDeviceDataStarted;

        private IAsyncResult dtmDeviceDataListAsyncResult;

        private IAsyncResult readDeviceDataAsyncResult;

        private IAsyncResult writeDeviceDataAsyncResult;
        #endregion

        #region Construction and Destruction
        /// <summary>
        /// Initializes a new instance of the <see cref = "DtmProxyFdt2" /> class.
        /// </summary>
        public DtmProxyFdt2(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            // Puts the three device-data operations into the idle state: no flag set and no
            // pending IAsyncResult, which is what CancelDtmDeviceDataOperation treats as nothing
            // running.
            this.WriteDeviceDataStarted = false;
            this.WriteDeviceDataAsyncResult = null;

            this.ReadInstanceDataStarted = false;
            this.DtmDeviceDataListAsyncResult = null;

            this.ReadDeviceDataStarted = false;
            this.ReadDeviceDataAsyncResult = null;
        }
        #endregion

        #region Public Instance Properties
        /// <inheritdoc />
        public string DTMID
        {
            get
            {
                // The id is only assigned by Init, so before that call the getter fails instead of
                // returning null.
                if (this.dtmID == null)
                {
                    throw new InvalidOperationException("DTMID not available. Call Init() first.");
                }

                return this.dtmID;
            }
        }

        public string TAG
        {
            get
            {
                return this.DtmContainer.DtmTag;
            }

            set
            {
                // Null and empty tags are both rejected, but with different exception types: null
                // gives ArgumentNullException, an empty string gives ArgumentException, both with
                // the same resource message.
                if (string.IsNullOrEmpty(value))
                {
                    if (value == null)
                    {
                        throw new ArgumentNullException("value", DtmRuntimeFdt2Resources.InvalidDtmTag);
                    }
                    
                    throw new ArgumentException(DtmRuntimeFdt2Resources.InvalidDtmTag, "value");
                }

                this.DtmContainer.DtmTag = value;
            }
        }

        public DeviceStatus DeviceStatus
        {
            get
            {
                // A DTM without online operations cannot report status; the getter logs this and
                // returns null instead of throwing.
                var onlineOperations = this.DtmContainer.Dtm.OnlineOperations;

                if (onlineOperations == null)
                {
                    this.LogEvent(
                        LogEventTypeEnum.Information, 
                        DtmRuntimeFdt2Resources.DTMProxy075);
                    return null;
                }

                // Reading the status needs a connection, so an offline DTM is first connected in
                // silent mode through ConditionallyConnect.
                this.ConditionallyConnect();

                // No callback or state is passed and End is called right after Begin, so the
                // getter blocks the calling thread until the DTM delivers the status.
                IAsyncResult asyncResult = onlineOperations.BeginReadDeviceStatus(null, null, null);

                return onlineOperations.EndReadDeviceStatus(asyncResult);
            }
        }

        public bool IsBusy
        {
            get
            {
                return this.dtmContainer.IsBusy;
            }
        }

        public bool IsGUIOpened
        {
            get
            {
                return this.DtmContainer.HasOpenGui;
            }
        }

        /// <inheritdoc />
        public ITypeInfoProvider DTMDeviceTypeInfo
        {
            get
            {
                return this.DtmContainer.DtmData.DeviceTypeInfo;
            }
        }

        /// <inheritdoc />
        public int DTMProcessID
        {
            get
            {
                return -1;
            }
        }

        /// <inheritdoc />
        public string DefaultFunctionId
        {
            get
            {
                // DTMFunctions is read once into a local so the null check and the value read use
                // the same object; a missing function info or a missing default id both yield
                // null.
                var functionInfo = this.DTMFunctions;

                if (functionInfo == null || functionInfo.DefaultFunctionId == null)
                {
                    return null;
                }

                // The numeric id is turned into an invariant-culture string here;
                // GetDefaultFunction later parses this string back into an int to search the
                // function tree.
                return functionInfo.DefaultFunctionId.Value.ToString(CultureInfo.InvariantCulture);
            }
        }

        /// <inheritdoc />
        public bool HideIdentificationAreaOnUiFunctions
        {
            get
            {
                // The container stores the opposite flag, so both accessors invert: setting Hide
                // to true sets ShowIdentificationArea to false.
                return !this.dtmContainer.ShowIdentificationArea;
            }

            set
            {
                this.dtmContainer.ShowIdentificationArea = !value;
            }
        }

        /// <inheritdoc />
        public bool IsOnline
        {
            get 
            {
                return this.DtmContainer.IsOnline;
            }
        }

        /// <inheritdoc />
        public bool IsScanningForHardware
        {
            get 
            {
                return this.DtmContainer.IsScanningForHardware;
            }
        }

        /// <inheritdoc />
        public SupportedTransfer SupportedOnlineTransfer
        {
            get 
            {
                // The container's transfer value is converted to this interface's
                // SupportedTransfer type through DataMapper.MapValue rather than returned
                // directly.
                return DataMapper.MapValue<SupportedTransfer>(this.DtmContainer.SupportedOnlineTransfer);
            }
        }

        /// <inheritdoc />
        public bool SupportsHardwareScan
        {
            get 
            {
                return this.DtmContainer.SupportsHardwareScan;
            }
        }

        public FDTVersion FdtVersion
        {
            get
            {
                return this.DTMDeviceTypeInfo.SupportedFDTVersion;
            }
        }

        public bool HasCommChannels
        {
            get
            {
                try
                {
                    // Goes through CommChannelInfos, which already wraps failures with the
                    // DTMProxy027 message; a failure there is wrapped once more by the catch
                    // below.
                    return this.CommChannelInfos.Any();
                }
                catch (Exception innerEx)
                {
                    throw ElveLinException.GetCausalException(this, DtmRuntimeFdt2Resources.DTMProxy027, innerEx);
                }
            }
        }

        public IReadOnlyCollection<CommChannelInfo> CommChannelInfos
        {
            get
            {
                try
                {
                    // ToList copies the container's channel infos into a new list, so the
                    // read-only collection handed out does not change when the container's set
                    // changes later.
                    return this.DtmContainer.CommChannelInfos.ToList().AsReadOnly();
                }
                catch (Exception innerEx)
                {
                    throw ElveLinException.GetCausalException(this, DtmRuntimeFdt2Resources.DTMProxy027, innerEx);
                }
            }
        }
        #region IDTM.IDTMProxy.CommChannels
        public ICommChannelProxyList CommChannels
        {
            get
            {
                try
                {
                    // Returns the container's own proxy list; callers that need an instance they
                    // may dispose use GetCommChannelByChannelId, which returns a clone.
                    return this.DtmContainer.CommChannelProxies;
                }
                catch (Exception innerEx)
                {
                    throw ElveLinException.GetCausalException(this, DtmRuntimeFdt2Resources.DTMProxy027, innerEx);
                }
            }
        }
        #endregion

        public bool HasBlocks
        {
            get
            {
                // Blocks is read twice; for a non-communication DTM it is null and the result is
                // false, while for a communication DTM the Blocks getter throws
                // NotSupportedException and that exception leaves this property.
                if (this.Blocks == null)
                {
                    return false;
                }

                return this.Blocks.Count() > 0;
            }
        }

        /// <inheritdoc />
        public IDTMProxyList Blocks
        {
            get
            {
                // Only the DTM category decides the result: any DTM that is not a communication
                // DTM has no block list and gets null.
                if (this.DTMDeviceTypeInfo.DTMType != DtmCategory.Communication)
                {
                    return null;
                }

                throw new NotSupportedException();
            }
        }

        /// <inheritdoc />
        public DTMStateEnum DTMState
        {
            get
            {
                // Together with FDTDTM this is one of the members that checks the container for
                // null, so before Init or after Dispose it reports Invalid instead of failing.
                if (this.DtmContainer == null)
                {
                    return DTMStateEnum.Invalid;
                }

                return this.DtmContainer.DTMState;
            }
        }

        /// <inheritdoc />
        public IDtm FDTDTM
        {
            get
            {
                // Returns null both when there is no container and when the container holds no DTM
                // object.
                if (this.DtmContainer == null)
                {
                    return null;
                }

                if (this.DtmContainer.Dtm == null)
                {
                    return null;
                }

                return this.DtmContainer.Dtm;
            }
        }

        /// <inheritdoc />
        public bool DtmSupportsInstanceData
        {
            get
            {
                // Support is judged by the presence of the DTM's InstanceData object; the
                // instance-data methods below use this to throw or to return an empty result.
                return this.DtmContainer.Dtm.InstanceData != null;
            }
        }

        /// <inheritdoc />
        public bool DtmSupportsDeviceData
        {
            get
            {
                // Support is judged by the presence of the DTM's DeviceData object; every
                // device-data method below checks this first and throws
                // DTMFunctionNotSupportedException when it is absent.
                return this.DtmContainer.Dtm.DeviceData != null;
            }
        }

        #endregion

        #region Private Instance Properties

        private IDtmContainerFdt2 DtmContainer
        {
            get
            {
                return this.dtmContainer;
            }
        }

        /// <summary>
        /// Flag to determine whether this instance is currently reading DTM device data, started by
        /// a call to <see cref = "ReadDtmDeviceDataList(ProgressCallback, ReadDtmDeviceDataListFdt2FinishedHandler)" />.
        /// </summary>
        private bool ReadDeviceDataStarted
        {
            get { return this.readDeviceDataStarted; }
            set { this.readDeviceDataStarted = value; }
        }

        /// <summary>
        /// Flag to determine whether this instance is currently reading DTM device data, started by
        /// a call to <see cref = "ReadDtmDeviceData" />.
        /// </summary>
        private bool ReadInstanceDataStarted
        {
            get { return this.readInstanceDataStarted; }
            set { this.readInstanceDataStarted = value; }
        }

        /// <summary>
        /// Holds the <see cref = "IAsyncResult" /> of the last <see cref = "IDeviceData.BeginGetDataInfo" /> operation.
        /// </summary>
        private IAsyncResult DtmDeviceDataListAsyncResult
        {
            get { return this.dtmDeviceDataListAsyncResult; }
            set { this.dtmDeviceDataListAsyncResult = value; }
        }

        /// <summary>
        /// Holds the <see cref = "IAsyncResult" /> of an ongoing <see cref = "IDeviceData.BeginRead" /> operation,
        /// it is <c>null</c> if <see cref = "ReadInstanceDataStarted" /> is <c>false</c>.
        /// </summary>
        private IAsyncResult ReadDeviceDataAsyncResult
        {
            get { return this.readDeviceDataAsyncResult; }
            set { this.readDeviceDataAsyncResult = value; }
        }

        /// <summary>
        /// Flag to determine whether this instance is currently writing DTM device data, started by
        /// a call to <see cref = "WriteDtmDeviceData" />.
        /// </summary>
        private bool WriteDeviceDataStarted
        {
            get { return this.writeDeviceDataStarted; }
            set { this.writeDeviceDataStarted = value; }
        }

        /// <summary>
        /// Holds the <see cref = "IAsyncResult" /> of an ongoing <see cref = "IDeviceData.BeginWrite" /> operation,
        /// it is <c>null</c> if <see cref = "WriteDeviceDataStarted" /> is <c>false</c>.
        /// </summary>
        private IAsyncResult WriteDeviceDataAsyncResult
        {
            get { return this.writeDeviceDataAsyncResult; }
            set { this.writeDeviceDataAsyncResult = value; }
        }
        #endregion

        #region Public Implementation of IDTM.IDTMProxy

        #region Lifecycle functions (i.e. initialize, save...)

        /// <inheritdoc />
        public void Init(IDtmContainerFdt2 dtmContainer, IDtmRuntimeDtmList runtimeDtmList, IDtmRuntimeTopology runtimeTopology)
        {
            // Init is one-shot: a null container is rejected and a second call on an initialized
            // proxy throws, because the container field is the initialized marker that Dispose
            // also checks.
            if (dtmContainer == null)
            {
                throw new ArgumentNullException("dtmContainer");
            }

            if (this.dtmContainer != null)
            {
                throw new InvalidOperationException("DtmProxy was already initialized.");
            }

            this.dtmContainer = dtmContainer;
            // The reference holder is created before anything else can fail later in Init, so a
            // proxy that got a container also holds its client reference, which Dispose releases.
            this.referenceHolder = new ReferenceHolder(this.dtmContainer.ClientReferences, this, "DtmProxyFdt2");

            this.dtmID = dtmContainer.DtmId;

            this.dtmRuntimeDtmList = runtimeDtmList;
            this.dtmRuntimeTopology = runtimeTopology;

            // Events are subscribed only after the container and id are stored, since handlers and
            // logging rely on both; Dispose unsubscribes from the same Events object.
            this.RegisterForDtmContainerEvents(this.DtmContainer.Events);

            this.LogEvent(
                LogEventTypeEnum.Verbose, 
                DtmRuntimeFdt2Resources.InitializeDtmProxy);
        }

        /// <inheritdoc />
        public void Save()
        {
        }

        #endregion

        #region Prepare and call Comm Channel for Address Setting

        /// <inheritdoc />
        public void SetChildBusAddresses(FdtList<DeviceAddressInfo> deviceAddressInfos, SetDeviceAddressMethod method)
        {
            if (deviceAddressInfos == null)
            {
                throw new ArgumentNullException("deviceAddressInfos");
            }

            // An empty list is rejected with DTMAddressSettingException before the try block, so
            // this exception is not wrapped by the causal exception below.
            if (deviceAddressInfos.Count == 0)
            {
                throw new DTMAddressSettingException(
                    this, 
                    this.DTMID, 
                    DtmRuntimeFdt2Resources.DTMProxy012,
                    null);
            }

            try
            {
                // Groups the address infos by the communication channel each child hangs on, so
                // the sub topology of every channel is asked once with all its children.
                var deviceInfosPerCommChannel = new Dictionary<string, FdtList<DeviceAddressInfo>>();

                foreach (DeviceAddressInfo deviceAddressInfo in deviceAddressInfos)
                {
                    // Null entries are skipped; a list holding only nulls passes the empty check,
                    // produces no groups and ends with Save without setting any address.
                    if (deviceAddressInfo != null)
                    {
                        // The child's system tag Guid is turned into the topology's string key and
                        // the node is asked for the channel id under this DTM as parent.
                        string channelId =
                            this.dtmRuntimeTopology.AllNodes[
                                GuidConverter.GuidToString(deviceAddressInfo.DtmSystemTag)].GetCommChannelID(
                                    this.DTMID);

                        FdtList<DeviceAddressInfo> deviceInfos;
                        // Example: infos for A and B on channel "1" and C on channel "2" give two
                        // groups, {A, B} and {C}, and so two SetDeviceAddressInternal calls below.
                        if (!deviceInfosPerCommChannel.ContainsKey(channelId))
                        {
                            deviceInfos = new FdtList<DeviceAddressInfo>();
                            deviceInfosPerCommChannel.Add(channelId, deviceInfos);
                        }
                        else
                        {
                            deviceInfos = deviceInfosPerCommChannel[channelId];
                        }

                        deviceInfos.Add(deviceAddressInfo);
                    }
                }

                foreach (string channelId in deviceInfosPerCommChannel.Keys)
                {
                    FdtList<DeviceAddressInfo> deviceInfos = deviceInfosPerCommChannel[channelId];

                    // The channel is taken from this DTM's own proxy list by id and cast to the
                    // FDT2 channel proxy type that SetDeviceAddressInternal needs.
                    var commChannel = (IFDT2CommChannelProxy)this.CommChannels[channelId];

                    this.SetDeviceAddressInternal(commChannel, method, deviceInfos);
                }

                this.Save();
            }
            catch (Exception ex)
            {
                // Any failure, including a DTMAddressSettingException from
                // SetDeviceAddressInternal or a missing topology node, is rethrown through
                // GetCausalException with the DTMProxy013 message.
                throw ElveLinException.GetCausalException(this, DtmRuntimeFdt2Resources.DTMProxy013, ex);
            }
        }
        #endregion

        #region UI related functions

        /// <inheritdoc />
        public bool OpenGUI(bool parentIsExtern)
        {
            // The default function is used only when it is a UI function; a missing default
            // function or one of another kind makes OpenGUI return false without opening anything.
            var uiFunction = this.GetDefaultFunction() as UiFunction;

            if (uiFunction == null)
            {
                return false;
            }

            this.DtmContainer.ExecuteUiFunction(uiFunction, parentIsExtern);

            return true;
        }

        /// <inheritdoc />
        public void CloseAllGUIs()
        {
            this.DtmContainer.CloseAllGuis(true, false);
        }

        /// <inheritdoc />
        public string GetReport(int resolution, Uri destination)
        {
            if (destination == null)
            {
                throw new ArgumentNullException("destination");
            }

            return this.DtmContainer.GetReport(resolution, destination);
        }
        #endregion

        #region Connection/Communication functions

        /// <inheritdoc />
        public void GoOnline(ConnectMode connectMode)
        {
            this.GoOnline(connectMode, string.Empty);
        }

        /// <inheritdoc />
        public void GoOffline(bool disconnectSubTopology)
        {
            try
            {
                // The topology performs the disconnect, optionally for the sub topology below this
                // DTM as well.
                this.dtmRuntimeTopology.SetDtmOffline(this.DTMID, disconnectSubTopology);
            }
            catch (DTMException)
            {
                // A DTMException is logged as a failure audit and rethrown unchanged; any other
                // exception is wrapped with the same DTMProxy030 message.
                this.LogEvent(
                    LogEventTypeEnum.FailureAudit, 
                    DtmRuntimeFdt2Resources.DTMProxy030);
                throw;
            }
            catch (Exception ex)
            {
                throw ElveLinException.GetCausalException(this, DtmRuntimeFdt2Resources.DTMProxy030, ex);
            }
        }

        /// <inheritdoc />
        public void UploadParameters()
        {
            this.DtmContainer.UploadParameters();
        }

        /// <inheritdoc />
        public void DownloadParameters()
        {
            this.DtmContainer.DownloadParameters();
        }

        /// <inheritdoc />
        public bool CancelOperation()
        {
            return this.DtmContainer.CancelOperation();
        }

        /// <inheritdoc />
        public void ScanHardware(DTMScanResultHandler result)
        {
            if (result == null)
            {
                throw new ArgumentNullException("result", DtmRuntimeFdt2Resources.DTMProxy070);
            }

            this.DtmContainer.ScanHardware(result);
        }

        /// <inheritdoc />
        public bool CancelScanHardware()
        {
            return this.DtmContainer.CancelScanHardware();
        }

        /// <inheritdoc />
        public void SetChildBusAddresses(string[] dtmSystemTags)
        {
            if (dtmSystemTags == null)
            {
                throw new ArgumentNullException("dtmSystemTags");
            }

            try
            {
                // When the frame has a GUI the addresses are set as transient, otherwise as
                // create-persistent.
                bool isTransient = this.dtmRuntimeDtmList.FrameHasGui;

                ITopologyNode parentNode = this.dtmRuntimeTopology.AllNodes[this.DTMID];

                var channelIdTochildIds = new Dictionary<string, List<ITopologyNode>>();
                // Builds a map from channel id to the child nodes on that channel; every tag must
                // exist in the topology, otherwise the lookup fails and the catch below wraps the
                // error.
                foreach (string childTag in dtmSystemTags)
                {
                    ITopologyNode childNode = this.dtmRuntimeTopology.AllNodes[childTag];
                    string channelId = childNode.GetCommChannelID(this.DTMID);

                    if (!channelIdTochildIds.ContainsKey(channelId))
                    {
                        channelIdTochildIds.Add(channelId, new List<ITopologyNode>());
                    }

                    channelIdTochildIds[channelId].Add(childNode);
                }

                // Iterates over this DTM's channels rather than the map, so children whose channel
                // id matches none of these channels are not passed on.
                foreach (IFDT2CommChannelProxy commChannel in this.CommChannels)
                {
                    var deviceInfos = new FdtList<DeviceAddressInfo>();

                    if (channelIdTochildIds.ContainsKey(commChannel.ChannelID))
                    {
                        foreach (ITopologyNode node in channelIdTochildIds[commChannel.ChannelID])
                        {
                            deviceInfos.Add(new DeviceAddressInfo(node.SystemTag));
                        }
                    }

                    // Channels with no children in the request are skipped, so an empty tag array
                    // leads to no address-setting call at all.
                    if (deviceInfos.Count == 0)
                    {
                        continue;
                    }

                    var method = isTransient
                                     ? SetDeviceAddressMethod.Transient
                                     : SetDeviceAddressMethod.CreatePersistent;

                    // Each DeviceAddressInfo carries only the child's system tag; GetValidList
                    // normalises the list before it goes to the channel's sub topology.
                    this.SetDeviceAddressInternal(
                                commChannel,
                                method,
                                Fdt2DatatypeHelper.GetValidList(deviceInfos));
                }
            }
            catch (Exception e)
            {
                throw ElveLinException.GetCausalException(this, DtmRuntimeFdt2Resources.DTMProxy013, e);
            }
        }

        /// <summary>
        /// Returns a clone of the channel proxy; the caller owns it and is expected to dispose it,
        /// as SetDeviceAddress does with its using block.
        /// </summary>
        public ICommChannelProxy GetCommChannelByChannelId(string channelId)
        {
            // Create a copy of the internal CommChannelProxy because the returned instance 
            // is passed to the plugin and should be disposed by him!
            return ((CommChannelProxyFdt2)this.CommChannels[channelId]).Clone();
        }

        public ICustomBusAddress GetCustomBusAddress(Guid profileGuid)
        {
            // Looks up the address info for the profile and uses its first device address; a
            // missing info or an empty address list both throw ArgumentException naming
            // profileGuid.
            AddressInfo addressInfo = this.GetAddressInfo(profileGuid);
            if (addressInfo == null)
            {
                throw new ArgumentException(
                            string.Format(CultureInfo.InvariantCulture, 
                            "Can not find AddressInfo as DTM {0} for given profile id", 
                            profileGuid),
                            "profileGuid");
            }

            DeviceAddress deviceAddress = addressInfo.DeviceAddresses.FirstOrDefault();
            if (deviceAddress == null)
            {
                throw new ArgumentException(
                            string.Format(
                                CultureInfo.InvariantCulture,
                                "Can not find DeviceAddress as DTM {0} for given profile id",
                                profileGuid),
                            "profileGuid");
            }

            // The conversion of the FDT2 device address into a custom bus address is done by a
            // provider resolved from the IoC container.
            return this.IocContainer.Resolve<ICustomBusAddressProviderFdt2>(true).GetBusAddressForFdt2(profileGuid, deviceAddress);
        }

        public IReadOnlyCollection<BusProtocol> GetActiveProtocols()
        {
            // The container is cast directly, so a container that does not implement the
            // active-protocols service fails here with an InvalidCastException.
            var activeProtocolService = (IDtmActiveProtocolsService)this.DtmContainer;
            return activeProtocolService.ActiveProtocols;
        }

        #endregion

        #region IDispose members

        /// <inheritdoc />
        public void Dispose()
        {
            // Locking is used to prevent reentering of Dispose before the reference to the submitting client was released
            // When double disposing may lead to the referenced client and the owning module not being released
            lock (this.initializedCheckSyncObject)
            {
                // An uninitialized proxy returns without setting the disposed flag, so it can
                // still be initialized and disposed normally afterwards.
                if (this.dtmContainer == null)
                {
                    // Object was not initialized before.
                    return;
                }
                
                if (this.disposed)
                {
                    return;
                }
                
                // The flag is set inside the lock; the remaining teardown runs outside it, and any
                // later caller returns at the check above.
                this.disposed = true;
            }

            // Logging and unsubscribing come before the container field is cleared, because the
            // private LogEvent writes through the container and the Events object is reached
            // through it.
            this.LogEvent(
                LogEventTypeEnum.Verbose, 
                DtmRuntimeFdt2Resources.DisposingDtmProxy);

            // Unsubscribe from events
            this.UnregisterFromDtmContainerEvents(this.dtmContainer.Events);

            this.referenceHolder.Dispose();

            // Clearing the container makes DTMState report Invalid and FDTDTM return null from now
            // on.
            this.dtmContainer = null;

            this.OnDisposed();
        }
        #endregion

        #region Addressing functions

        /// <inheritdoc />
        public void SetDeviceAddress(Guid protocolId, DeviceAddress deviceAddress)
        {
            if (deviceAddress == null)
            {
                throw new ArgumentNullException("deviceAddress");
            }

            try
            {
                string parentTag = null;
                // The topology fills parentTag through the ref argument and returns the id of the
                // parent's channel this DTM is connected to.
                string channelId = this.dtmRuntimeTopology.GetParentCommChannelId(this.DTMID, ref parentTag);

                // The parent DTM is opened from the runtime list and its channel is fetched as a
                // clone; both are disposed by the using blocks when address setting ends.
                using (var parentDTM = (IDTMProxy)this.dtmRuntimeDtmList[parentTag].OpenDTM())
                {
                    using (var commChannel = (IFDT2CommChannelProxy)parentDTM.GetCommChannelByChannelId(channelId))
                    {
                        var deviceInfos = new FdtList<DeviceAddressInfo>();

                        // A single entry describing this DTM: its own system tag, the requested
                        // address and the protocol, set through the parent's channel as
                        // CreateTransient.
                        var deviceInfo = new DeviceAddressInfo
                                                      {
                                                          DtmSystemTag = this.DtmContainer.SystemTag, 
                                                          Address = deviceAddress, 
                                                          ProtocolId = protocolId
                                                      };

                        deviceInfos.Add(deviceInfo);

                        this.SetDeviceAddressInternal(
                                    commChannel,
                                    SetDeviceAddressMethod.CreateTransient,
                                    Fdt2DatatypeHelper.GetValidList(deviceInfos));

                        this.Save();
                    }
                }
            }
            catch (Exception e)
            {
                throw ElveLinException.GetCausalException(this, DtmRuntimeFdt2Resources.DTMProxy013, e);
            }
        }

        #endregion

        #region Loading functions

        /// <inheritdoc />
        public AddressInfo GetAddressInfo(Guid profile)
        {
            return this.DtmContainer.GetAddressInfo(profile);
        }

        /// <inheritdoc />
        public ProcessDataInfo GetProcessDataInfo(Guid profile)
        {
            return this.DtmContainer.GetProcessDataInfo(profile);
        }
        #endregion

        #region Data Exchange functions

        /// <inheritdoc />
        public DataInfo GetDtmInstanceDataList()
        {
            //// Check for IInstanceData support
            if (!this.DtmSupportsInstanceData)
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported);

                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.DTMProxy078);

                return new DataInfo();
            }

            IInstanceData instanceData = this.DtmContainer.Dtm.InstanceData;

            this.LogEvent(
                LogEventTypeEnum.Information, 
                DtmRuntimeFdt2Resources.DTMProxy079);

            // Synchronous use of the asynchronous pair: no callback or state is passed and End is
            // called immediately, so this call blocks until the data info is available.
            IAsyncResult asyncResult = instanceData.BeginGetDataInfo(null, null, null);
            return instanceData.EndGetDataInfo(asyncResult);
        }

        /// <inheritdoc />
        public FdtList<ResponseInfo> ReadDtmInstanceData(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progressFunction)
        {
            //// Check for IInstanceData support
            if (!this.DtmSupportsInstanceData)
            {
                // A DTM without instance data makes reading fail with
                // DTMFunctionNotSupportedException carrying this DTM's id.
                string resourceString = DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported;
                throw new DTMFunctionNotSupportedException(this, this.DTMID, resourceString);
            }

            IInstanceData instanceData = this.DtmContainer.Dtm.InstanceData;

            //// Read data
            this.LogEvent(
                LogEventTypeEnum.Information, 
                DtmRuntimeFdt2Resources.IInstanceDataBeginReadCall);

            // Begin is called outside the try block, so its exceptions pass through unchanged;
            // only an FdtInvalidDataObjectException from EndRead is converted.
            IAsyncResult result = instanceData.BeginRead(readRequests, progressFunction, null, null);

            try
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.IInstanceDataEndReadCall);

                FdtList<ResponseInfo> responseInfos = instanceData.EndRead(result);

                return responseInfos;
            }
            catch (FdtInvalidDataObjectException fde)
            {
                string resourceString = DtmRuntimeFdt2Resources.ArgumentExceptionForIDeviceDataEndReadDueToFdtInvalidDataObjectException;
                // The invalid data object is reported as an ArgumentException with the parameter
                // name readRequest and the original exception as inner exception.
                throw new ArgumentException(resourceString, "readRequest", fde);
            }
        }

        /// <inheritdoc />
        public FdtList<ResponseInfo> WriteDtmInstanceData(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progressFunction)
        {
            //// Check for IInstanceData support
            if (!this.DtmSupportsInstanceData)
            {
                string resourceString = DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported;
                throw new DTMFunctionNotSupportedException(this, this.DTMID, resourceString);
            }

            IInstanceData instanceData = this.DtmContainer.Dtm.InstanceData;

            //// Write data
            this.LogEvent(
                LogEventTypeEnum.Information, 
                DtmRuntimeFdt2Resources.IInstanceDataBeginWriteCall);

            // As with reading, only EndWrite failures of the two invalid-value and
            // invalid-data-object kinds are mapped to ArgumentException; anything else passes
            // through.
            IAsyncResult result = instanceData.BeginWrite(writeRequests, progressFunction, null, null);

            try
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.IInstanceDataEndWriteCall);

                FdtList<ResponseInfo> responseInfos = instanceData.EndWrite(result);

                return responseInfos;
            }
            catch (FdtInvalidValueException fdte)
            {
                string resourceString = DtmRuntimeFdt2Resources.ArgumentExceptionForIDeviceDataEndWriteDueToFdtInvalidValueException;
                throw new ArgumentException(resourceString, "writeRequest", fdte);
            }
            catch (FdtInvalidDataObjectException fde)
            {
                string resourceString = DtmRuntimeFdt2Resources.ArgumentExceptionForIDeviceDataEndWriteDueToFdtInvalidDataObjectException;
                throw new ArgumentException(resourceString, "writeRequest", fde);
            }
        }

        /// <inheritdoc />
        public void ReadDtmDeviceDataList(ProgressCallback progress, ReadDtmDeviceDataListFdt2FinishedHandler finished)
        {
            //// Check for IDeviceData support
            if (!this.DtmSupportsDeviceData)
            {
                string resourceString = DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;
                throw new DTMFunctionNotSupportedException(this, this.DTMID, resourceString);
            }

            IDeviceData deviceData = this.DtmContainer.Dtm.DeviceData;

            // Get device data objects (DDO) of DTM
            this.LogEvent(
                LogEventTypeEnum.Information, 
                DtmRuntimeFdt2Resources.IDeviceDataBeginReadCall);

            // The finished handler travels as the async state, and ReadDtmDeviceDataListEnd runs
            // as completion callback, takes the handler back from AsyncState and reports the
            // result.
            this.DtmDeviceDataListAsyncResult = deviceData.BeginGetDataInfo(
                progress, 
                this.ReadDtmDeviceDataListEnd,
                finished);

            // The flag tells CancelDtmDeviceDataOperation to cancel a data-info request;
            // ReadDtmDeviceDataListEnd clears it when the operation ends.
            this.ReadDeviceDataStarted = true;
        }

        /// <inheritdoc />
        public void ReadDtmDeviceData(
            FdtList<ReadRequest> readRequests,
            ProgressCallback<FdtList<ResponseInfo>> progressFunction,
            ReadDtmDeviceDataFdt2FinishedHandler finishedCallback)
        {
            //// Check for IDeviceData support
            if (!this.DtmSupportsDeviceData)
            {
                string resourceString = DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;
                throw new DTMFunctionNotSupportedException(this, this.DTMID, resourceString);
            }

            IDeviceData deviceData = this.DtmContainer.Dtm.DeviceData;

            //// Read data
            this.LogEvent(
                LogEventTypeEnum.Information, 
                DtmRuntimeFdt2Resources.IDeviceDataBeginReadCall);

            // Same pattern as the data list: the finished callback is the async state,
            // ReadDtmDeviceDataEnd is the completion callback, and the IAsyncResult is kept for
            // cancelling.
            this.ReadDeviceDataAsyncResult = deviceData.BeginRead(
                readRequests, 
                progressFunction, 
                this.ReadDtmDeviceDataEnd, 
                finishedCallback);
            // This flag marks a running device-data read for CancelDtmDeviceDataOperation;
            // ReadDtmDeviceDataEnd resets it and the stored IAsyncResult.
            this.ReadInstanceDataStarted = true;
        }

        /// <inheritdoc />
        public void WriteDtmDeviceData(
            FdtList<WriteRequest> writeRequests,
            ProgressCallback<FdtList<ResponseInfo>> progress,
            WriteDtmDeviceDataFdt2FinishedHandler finished)
        {
            //// Check for IDeviceData support
            if (!this.DtmSupportsDeviceData)
            {
                string resourceString = DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;
                throw new DTMFunctionNotSupportedException(this, this.DTMID, resourceString);
            }

            IDeviceData deviceData = this.DtmContainer.Dtm.DeviceData;

            this.LogEvent(
                LogEventTypeEnum.Information, 
                DtmRuntimeFdt2Resources.IDeviceDataBeginWriteCall);

            // The write result is kept in WriteDeviceDataAsyncResult so CancelWrite can address
            // this operation; WriteDtmDeviceDataEnd clears it.
            this.WriteDeviceDataAsyncResult = deviceData.BeginWrite(
                writeRequests, 
                progress, 
                this.WriteDtmDeviceDataEnd, 
                finished);
            this.WriteDeviceDataStarted = true;
        }

        /// <inheritdoc />
        public void CancelDtmDeviceDataOperation()
        {
            //// Check for IDeviceData support
            if (!this.DtmSupportsDeviceData)
            {
                string resourceString = DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;
                throw new DTMFunctionNotSupportedException(this, this.DTMID, resourceString);
            }

            IDeviceData deviceData = this.DtmContainer.Dtm.DeviceData;

            //// Cancelling DTMDataList
            if (this.ReadDeviceDataStarted)
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.IDeviceDataCancelGetDataInfoCall);

                deviceData.CancelGetDataInfo(this.DtmDeviceDataListAsyncResult);
            }
            else if (this.ReadInstanceDataStarted)
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.IDeviceDataCancelReadCall);

                deviceData.CancelRead(this.ReadDeviceDataAsyncResult);
            }
            else if (this.WriteDeviceDataStarted)
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.IDeviceDataCancelWriteCall);

                deviceData.CancelWrite(this.WriteDeviceDataAsyncResult);
            }
            else
            {
                // With no device-data operation marked as running, cancelling is rejected with
                // InvalidOperationException rather than ignored.
                throw new InvalidOperationException(
                            DtmRuntimeFdt2Resources.InvalidOperationExceptionNoReadingNorWritingDeviceDataOperationRunning);
            }
        }
        #endregion

        #region Local methods
        #endregion
        #endregion

        #region Protected Implementation of DtmProxyBase

        /// <inheritdoc />
        protected void LogEvent(LogEventTypeEnum type, string message, params object[] data)
        {
            // Leave before we have been initialized or if there is no EventLoggingAspect in this case
            if (this.EventLoggingAspect == null)
            {
                return;
            }

            var newEvent = new LogEvent
                               {
                                   Type = type, 
                                   Source = InternalModuleInfo.ModuleName, 
                                   DtmSystemGuiLabel = this.TAG,
                                   DtmId = this.DTMID, 
                                   Message = message, 
                                   Data = data
                               };

            this.EventLoggingAspect.LogEvent(newEvent);
        }
        #endregion

        #region Private Class Methods

        /// <summary>
        /// Creates the function arguments holding the default values of all mandatory input arguments
        /// of the given command function.
        /// </summary>
        /// <param name="function">Command function to create the arguments for</param>
        /// <returns>The valid list of function arguments.</returns>
        private static FdtList<FunctionArgument> GetMandatoryFunctionArguments(CommandFunction function)
        {
            // Collects one argument per non-optional input description, each holding that
            // description's default value; a function without input descriptions gives an empty
            // list.
            var arguments = new FdtList<FunctionArgument>();

            if (function.InputArguments != null)
            {
                foreach (FunctionArgumentDescription description in function.InputArguments)
                {
                    if (!description.IsOptional)
                    {
                        arguments.Add(new FunctionArgument(description.Id, description.DefaultValue));
                    }
                }
            }

            return Fdt2DatatypeHelper.GetValidList(arguments);
        }

        /// <summary>
        /// Verifies that all FDT2 function arguments which are marked as required will be available on function execution.
        /// </summary>
        /// <param name="functionArgumentDescriptions">Function argument descriptions to verify</param>
        /// <param name="functionArguments">Function arguments to verify functionArgumentDescriptions with</param>
        /// <exception cref="InvalidOperationException">
        /// Thrown if functionArgumentDescriptions contains at least one FDT2 function argument that is marked as required but will not be available on execution.
        /// </exception>
        private static void ValidateFunctionArgumentsAndDescription(
            FdtList<FunctionArgumentDescription> functionArgumentDescriptions,
            FdtList<FunctionArgument> functionArguments)
        {
            // With no descriptions there is nothing required, so any argument list, including
            // null, passes.
            if (functionArgumentDescriptions == null)
            {
                return; // nothing to test against
            }

            // for each argument get the id
            var mandatoryIds = functionArgumentDescriptions.Where(arg => !arg.IsOptional).Select(arg => arg.Id).ToList();

            // just go on if there are arguments hat are mandatory
            if (mandatoryIds.Any())
            {
                // A null argument list fails as soon as at least one description is mandatory;
                // with only optional descriptions it is accepted.
                if (functionArguments == null)
                {
                    throw new InvalidOperationException(DtmRuntimeFdt2Resources.InvalidOperationExceptionLostMandatoryFunctionArguments);
                }

                // if there are mandatory arguments, test if they're available on execution; i.e. if their ids are in the id list - if not throw
                if (mandatoryIds.Any(id => !functionArguments.Exists(a => a.Id == id)))
                {
                    throw new InvalidOperationException(DtmRuntimeFdt2Resources.InvalidOperationExceptionLostMandatoryFunctionArguments);
                }
            }
        }

        /// <summary>
        /// Internal method called to set child bus addresses via the given communication channel.
        /// </summary>
        /// <param name="parentChannel">
        /// Object representing the communication channel of the parent DTM.
        /// </param>
        /// <param name="method">
        /// Method used to set the device addresses.
        /// </param>
        /// <param name="deviceInfos">
        /// Address information of the child devices.
        /// </param>
        /// <exception cref="DTMFunctionNotSupportedException">
        /// Thrown if the communication channel does not support the sub topology interface.
        /// </exception>
        /// <exception cref="DTMAddressSettingException">
        /// Thrown if bus address setting was not successful.
        /// </exception>
        private void SetDeviceAddressInternal(IFDT2CommChannelProxy parentChannel, SetDeviceAddressMethod method, FdtList<DeviceAddressInfo> deviceInfos)
        {
            // The channel must expose a sub topology; without one the method throws
            // DTMFunctionNotSupportedException before the try block, so that exception is not
            // wrapped.
            var subtopology = parentChannel.FDTChannel.SubTopology;
            if (subtopology == null)
            {
                throw new DTMFunctionNotSupportedException(this, this.DTMID, DtmRuntimeFdt2Resources.FdtDeviceTypeNotSupportedExceptionCommunicationChannelDoesNotSupportSubTopologyInterface);
            }
            try
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.DTMProxy076);

                // The wait event is handed to Begin as async state; the completion callback casts
                // AsyncState back to the event and sets it, and the method waits on it before
                // calling End.
                using (DynamicWaitEvent awaitAddressConfigurationFinishedEvent = new DynamicWaitEvent(true, false))
                {
                    IAsyncResult result = subtopology.BeginSetChildrenAddresses(deviceInfos, method, null, delegate(IAsyncResult setDeviceAddressAsyncResult)
                    {
                        ((DynamicWaitEvent)setDeviceAddressAsyncResult.AsyncState).Set();
                    }, awaitAddressConfigurationFinishedEvent);

                    awaitAddressConfigurationFinishedEvent.Wait(-1);

                    // The sub topology returns the entries that need reporting; null or an empty
                    // list counts as success and is only logged.
                    var deviceError = subtopology.EndSetChildrenAddresses(result);
                    if (deviceError == null || deviceError.Count == 0)
                    {
                        string resultString = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmProxy10, new object[] { });

                        this.LogEvent(
                            LogEventTypeEnum.Success, 
                            resultString);
                    }
                    else
                    {
                        // Each returned entry is classified by GetCommChannelErrorInfo; only
                        // entries it marks as relevant are collected, so a list holding only
                        // successful, unsupported or ignored results ends without an exception.
                        var errorList = new List<DTMAddressSettingException.AddressSettingErrorInfo>();

                        foreach (var deviceInfo in deviceError)
                        {
                            var errorInfo = this.GetCommChannelErrorInfo(deviceInfo);
                            if (errorInfo != null)
                            {
                                errorList.Add(errorInfo);
                            }
                        }

                        if (errorList.Count > 0)
                        {
                            // One exception carries all relevant per-device errors, each with the
                            // result name, the device's error description and its braced tag.
                            throw new DTMAddressSettingException(
                                        this,
                                        this.DTMID,
                                        DtmRuntimeFdt2Resources.DTMProxy077,
                                        errorList.ToArray());
                        }
                    }
                }
            }
            catch (DTMAddressSettingException)
            {
                throw;
            }
            catch (Exception ex)
            {
                throw new DTMAddressSettingException(
                            this, 
                            this.DTMID, 
                            DtmRuntimeFdt2Resources.DTMProxy013, 
                            null, 
                            ex);
            }
        }

        /// <summary>
        /// Turns one per-device result into an error entry and logs it. The log level is Failure
        /// for relevant results and Information for the rest. Successful, NotSupported and IgnoredNoHardware
        /// are only logged and yield null, so they never reach the thrown exception.
        /// </summary>
        private DTMAddressSettingException.AddressSettingErrorInfo GetCommChannelErrorInfo(DeviceAddressInfo info)
        {
            bool isErrorRelevant;
            string errorMessage;
            // The "B" format writes the Guid with braces around the hyphenated digits, and this
            // string is used in the log text and in the error info.
            string deviceTag = info.DtmSystemTag.ToString("B");

            var settingResult = info.SettingResultInformation;
            switch (settingResult)
            {
                // Failed and AlreadySet are the two results treated as errors; the other three
                // known results only produce an information log entry.
                case DeviceAddressSettingResult.Failed:
                    isErrorRelevant = true;
                    errorMessage = string.Format(
                        CultureInfo.InvariantCulture, 
                        DtmRuntimeFdt2Resources.DTMProxy021, 
                        deviceTag);
                    break;
                case DeviceAddressSettingResult.Successful:
                    isErrorRelevant = false;
                    errorMessage = string.Format(
                        CultureInfo.InvariantCulture, 
                        DtmRuntimeFdt2Resources.DTMProxy022, 
                        deviceTag);
                    break;
                case DeviceAddressSettingResult.AlreadySet:
                    isErrorRelevant = true;
                    errorMessage = string.Format(
                        CultureInfo.InvariantCulture, 
                        DtmRuntimeFdt2Resources.DTMProxy023, 
                        deviceTag);
                    break;
                case DeviceAddressSettingResult.NotSupported:
                    isErrorRelevant = false;
                    errorMessage = string.Format(
                        CultureInfo.InvariantCulture, 
                        DtmRuntimeFdt2Resources.DTMProxy034, 
                        deviceTag);
                    break;
                case DeviceAddressSettingResult.IgnoredNoHardware:
                    isErrorRelevant = false;
                    errorMessage = string.Format(
                        CultureInfo.InvariantCulture, 
                        DtmRuntimeFdt2Resources.DTMProxy030, 
                        deviceTag);
                    break;
                default:
                    // A value outside the five handled results throws NotSupportedException;
                    // inside SetDeviceAddressInternal this is wrapped into a
                    // DTMAddressSettingException.
                    throw new NotSupportedException("Unknown value of enum 'DeviceAddressSettingResult' detected. Type is: " + settingResult.GetType().FullName);
            }

            this.LogEvent(
                isErrorRelevant ? LogEventTypeEnum.Failure : LogEventTypeEnum.Information, 
                errorMessage);

            return isErrorRelevant ? new DTMAddressSettingException.AddressSettingErrorInfo(settingResult.ToString(), info.ErrorDescription, deviceTag) : null;
        }

        /// <summary>
        /// Check if a connection to a device is already established. If yes, nothing is done; if no, a connection to a
        /// device is established - relevant for some methods which require a connection (e.g. getDataInfo(), write(),
        /// getInstanceDataList()...).
        /// </summary>
        private void ConditionallyConnect()
        {
            // Within this file DeviceStatus is the caller; it connects silently only when the
            // container reports the DTM offline and otherwise does nothing.
            if (!this.IsOnline)
            {
                //// Connect silently -> no Framework GUI is shown
                this.GoOnline(ConnectMode.Silent);
            }
        }

        /// <summary>
        /// Executes the given document function.
        /// </summary>
        /// <param name="function">
        /// Function to execute
        /// </param>
        private void ExecuteFunction(DocumentFunction function)
        {
            this.DtmContainer.ExecuteDocumentFunction(function);    // Execute document function
        }

        /// <summary>
        /// Returns the default function
        /// </summary>
        /// <returns>the default function</returns>
        private ExecutableFunction GetDefaultFunction()
        {
            // Three cases give null: the container has no function info, the default id string is
            // null or empty, or it does not parse as an int.
            var functionInfo = this.DtmContainer.FunctionInfo;

            if (functionInfo == null)
            {
                return null;
            }

            string id = this.DefaultFunctionId;

            if (string.IsNullOrEmpty(id))
            {
                return null;
            }

            int defaultId;

            // DefaultFunctionId formats the id with the invariant culture, so parsing here
            // reverses that string and yields the same number.
            if (!int.TryParse(id, out defaultId))
            {
                return null;
            }

            var executableFunction = this.GetDefaultFunction(defaultId, functionInfo.FunctionItems);
            return executableFunction;
        }

        private ExecutableFunction GetDefaultFunction(int id, IEnumerable<FunctionItem> items)
        {
            // Depth-first search in item order: a group is searched completely before the items
            // after it, so with items [Group{F5}, F5] and id 5 the function inside the group is
            // returned.
            foreach (var functionItem in items)
            {
                var executableFunction = functionItem as ExecutableFunction;
                if (executableFunction != null)
                {
                    if (executableFunction.FunctionId == id)
                    {
                        return executableFunction;
                    }
                }
                else
                {
                    var group = functionItem as FunctionGroup;
                    if (group != null)
                    {
                        var result = this.GetDefaultFunction(id, group.FunctionItems);
                        if (result != null)
                        {
                            return result;
                        }
                    }
                }
            }

            return null;
        }

        private void ReadDtmDeviceDataListEnd(IAsyncResult result)
        {
            // The finished handler is carried as the async state; if it is missing, the flag is
            // cleared and EndGetDataInfo is not called at all.
            var finishedCallback = result.AsyncState as ReadDtmDeviceDataListFdt2FinishedHandler;

            if (finishedCallback == null)
            {
                this.ReadDeviceDataStarted = false;
                return;
            }

            try
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.IDeviceDataEndReadCall);

                // On success the data info is wrapped in a result object and passed to the handler
                // together with this DTM's id.
                var callbackArguments = new AsyncOperationResult<DataInfo>(
                                      this.DtmContainer.Dtm.DeviceData.EndGetDataInfo(result));

                finishedCallback(this.DTMID, callbackArguments);
            }
            catch (FdtOperationCancelledException)
            {
                this.LogEvent(
                    LogEventTypeEnum.Information,
                    DtmRuntimeFdt2Resources.IDeviceDataEndGetDataInfoIsCanceled);

                // A cancelled request is reported with a result object built without a value or
                // error, so the handler can tell it from a failure.
                var callbackArguments = new AsyncOperationResult<DataInfo>();
                finishedCallback(this.DTMID, callbackArguments);
            }
            catch (FdtException fdtException)
            {
                // Other FDT failures reach the handler as an error result; exceptions of other
                // types are not caught here and leave the callback after the finally block runs.
                var callbackArguments = new AsyncOperationResult<DataInfo>(fdtException);
                finishedCallback(this.DTMID, callbackArguments);
            }
            finally
            {
                // Runs on every path, so after the handler has been called, or after an exception,
                // no data-list read is considered running any more.
                this.ReadDeviceDataStarted = false;
            }
        }

        private void ReadDtmDeviceDataEnd(IAsyncResult result)
        {
            AsyncOperationResult<FdtList<ResponseInfo>> callbackArguments;

            // Every exception is turned into a result: success carries the responses, cancellation
            // an empty result, FDT errors the exception itself and anything else a wrapping
            // runtime exception.
            try
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.IDeviceDataEndReadCall);

                callbackArguments = new AsyncOperationResult<FdtList<ResponseInfo>>(this.DtmContainer.Dtm.DeviceData.EndRead(result));
            }
            catch (FdtOperationCancelledException)
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    "IDeviceDataEndRead is canceled");

                callbackArguments = new AsyncOperationResult<FdtList<ResponseInfo>>();
            }
            catch (FdtException fdtException)
            {
                callbackArguments = new AsyncOperationResult<FdtList<ResponseInfo>>(fdtException);
            }
            catch (Exception ex)
            {
                callbackArguments = new AsyncOperationResult<FdtList<ResponseInfo>>(new ElveLinException(this, "ReadDtmDeviceData failed with unexpected exception", ex));
            }
            finally
            {
                // The pending result and flag are cleared before the finished callback is called,
                // so the callback finds the proxy idle and can start a new read.
                this.ReadDeviceDataAsyncResult = null;
                this.ReadInstanceDataStarted = false;
            }

            // The callback is called outside the try block, so an exception thrown by the callback
            // itself is not turned into a result and leaves this method.
            var finishedCallback = result.AsyncState as ReadDtmDeviceDataFdt2FinishedHandler;
            if (finishedCallback != null)
            {
                finishedCallback(this.DTMID, callbackArguments);
            }
        }

        private void WriteDtmDeviceDataEnd(IAsyncResult result)
        {
            AsyncOperationResult<FdtList<ResponseInfo>> callbackArguments;

            try
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    DtmRuntimeFdt2Resources.IDeviceDataEndWriteCall);

                // Mirrors ReadDtmDeviceDataEnd for writing: all outcomes become a result object,
                // the write state is cleared in finally, and the finished callback from the async
                // state is called last.
                callbackArguments = new AsyncOperationResult<FdtList<ResponseInfo>>(this.DtmContainer.Dtm.DeviceData.EndWrite(result));
            }
            catch (FdtOperationCancelledException)
            {
                this.LogEvent(
                    LogEventTypeEnum.Information, 
                    "IDeviceDataEndWrite is canceled");

                callbackArguments = new AsyncOperationResult<FdtList<ResponseInfo>>();
            }
            catch (FdtException fdtException)
            {
                callbackArguments = new AsyncOperationResult<FdtList<ResponseInfo>>(fdtException);
            }
            catch (Exception ex)
            {
                callbackArguments = new AsyncOperationResult<FdtList<ResponseInfo>>(new ElveLinException(this, "WriteDtmDeviceData failed with unexpected exception", ex));
            }
            finally
            {
                this.WriteDeviceDataAsyncResult = null;
                this.WriteDeviceDataStarted = false;
            }

            // A missing or differently typed async state means no callback is called, while the
            // write state has still been cleared.
            var finished = result.AsyncState as WriteDtmDeviceDataFdt2FinishedHandler;
            if (finished != null)
            {
                finished(this.DTMID, callbackArguments);
            }
        }

        private void LogEvent(LogEventTypeEnum type, string message)
        {
            // Two-argument LogEvent calls in this file resolve to this overload, because its
            // normal form fits better than the params overload; it writes through the container,
            // so it needs a container set.
            this.dtmContainer.LogDtmEvent(type, message, new object[] { });
        }

        #endregion
    }
}
