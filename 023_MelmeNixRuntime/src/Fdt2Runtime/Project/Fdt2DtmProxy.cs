using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Network;
using Fdt.Dtm.Reporting;
using System.Globalization;
using Fdt.Dtm.IO;
using Fdt.Dtm.DataAccess;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;


namespace MelmeNix.Runtime.Fdt2Runtime.Project {
  internal partial class Fdt2DtmProxy : DtmProxyBase, IFDT2DTMProxy {
    #region Fields

    /// <summary>
    /// Associated object we want to synchronize access to.
    /// </summary>
    private readonly object _dtmContainerSync = new object();
    private bool _disposing;

    private Fdt2DtmContainer _dtmContainer;
    private DtmList _dtmList;
    private DtmTopology _topology;

    /// <summary>
    /// Holds the identification of the wrapping DTM Proxy.
    /// </summary>
    private string _dtmId;

    private ReferenceHolder _containerHolder;

    #endregion
    #region Constructors

    public Fdt2DtmProxy(BaseAspects baseAspects)
      : base(baseAspects) {
      this.GetDataInfoIsActive = false;
      this.GetDataInfoAsyncResult = null;

      this.ReadDeviceDataIsActive = false;
      this.ReadDeviceDataAsyncResult = null;

      this.WriteDeviceDataIsActive = false;
      this.WriteDeviceDataAsyncResult = null;
    }

    #endregion
    #region Properties

    /// <summary>
    /// Gets a unique identifier of the wrapping DTM Proxy.
    /// </summary>
    public string DTMID {
      get {
        // The id is only set by Init, so reading it before initialization throws instead of
        // returning null.
        if (_dtmId == null) {
          throw new InvalidOperationException("The DTM ID should be retrived after the DTM proxy was initialized.");
        }

        return _dtmId;
      }
    }

    public string TAG {
      get {
        return this.DtmContainer.DtmTag;
      }
      set {
        // Null and empty tags are rejected with different exception types: ArgumentNullException
        // for null and ArgumentException for empty.
        if (string.IsNullOrEmpty(value)) {
          if (value == null) {
            throw new ArgumentNullException("value", FrameProjectResources.InvalidDtmTag);
          }
          throw new ArgumentException(FrameProjectResources.InvalidDtmTag, "value");
        }

        this.DtmContainer.DtmTag = value;
      }
    }

    public DeviceStatus DeviceStatus {
      get {
        // used by $DTM(device_status).
        var onlineOperation = this.DtmContainer.Dtm.OnlineOperations;

        // DTMs that offer no online operations report a null status rather than an error.
        if (onlineOperation == null) {
          this.LogDtmEvent(LogEventTypeEnum.fdtInfo, FrameProjectResources.DTMProxy075);
          return null;
        }

        // Reading the status may make the DTM go online as a side effect. It is a blocking call,
        // because Begin is followed directly by End.
        EnsureDtmHasConnectionToDevice();
        var asyncResult = onlineOperation.BeginReadDeviceStatus(null, null, null);
        return onlineOperation.EndReadDeviceStatus(asyncResult);
      }
    }

    public bool IsBusy {
      get { return _dtmContainer.IsBusy; }
    }

    public bool IsGUIOpened {
      get { return this.DtmContainer.HasOpenGui; }
    }

    public TypeInfoProvider DTMDeviceTypeInfo {
      get { return this.DtmContainer.DtmData.DeviceTypeInfo; }
    }

    /// <summary>
    /// Gets the process ID of the DTM process. This is used by $DTM(process_id).
    /// </summary>
    public int DTMProcessID {
      // Always returns -1 for this proxy.
      get {
        // FDT 1.2 specific
        return -1;
      }
    }

    /// <summary>
    /// Gets a <see cref="FunctionInfo"/> containing informations for UI functions of the DTM.
    /// </summary>
    public FunctionInfo DTMFunctions {
      get {
        return this.DtmContainer.FunctionInfo;
      }
    }

    public string DefaultFunctionId {
      get {
        var functionInfo = this.DTMFunctions;
        if (functionInfo != null && functionInfo.DefaultFunctionId != null) {
          return functionInfo.DefaultFunctionId.Value.ToString(CultureInfo.InvariantCulture);
        }

        return null;
      }
    }

    public ReportInfo AvailableReports {
      get {
        return this.DtmContainer.AvailableReports;
      }
    }

    public bool HideIdentificationAreaOnUiFunctions {
      // The proxy property is the inverse of the container's flag. Both the getter and the setter
      // negate it.
      get { return !_dtmContainer.ShowIdentificationArea; }
      set { _dtmContainer.ShowIdentificationArea = !value; }
    }

    public bool IsOnline {
      get { return this.DtmContainer.IsOnline; }
    }

    public bool IsScanningForHardware {
      get { return this.DtmContainer.IsScanningForHardware; }
    }

    /// <summary>
    /// Gets a FDT channel identification (ID) String indication about the 
    /// supported transferable protocols between Frame and DTM.
    /// </summary>
    public SupportedTransfer SupportedOnlineTransfer {
      get { return this.DtmContainer.SupportedOnlineTransfer; }
    }

    public bool SupportsHardwareScan {
      get { return this.DtmContainer.SupportsHardwareScan; }
    }

    public FDTVersion FdtVersion {
      get { return this.DTMDeviceTypeInfo.SupportedFDTVersion; }
    }

    public bool HasModules {
      get {
        // Count() enumerates the whole sequence. Null is treated as having no modules.
        return (this.Modules != null) ? (this.Modules.Count() > 0) : false;
      }
    }

    public bool HasCommChannels {
      get {
        try {
          return this.CommChannelInfos.Any();
        } catch (Exception ex) {
          throw RuntimeFrameException.GetCausalException(this,
                                                         FrameProjectResources.DTMProxy027, ex);
        }
      }
    }

    /// <summary>
    /// Gets a list of <see cref="CommChannelInfo"/> for the available communication channels.
    /// </summary>
    public ReadOnlyCollection<CommChannelInfo> CommChannelInfos {
      get {
        try {
          // deep copy the commChannelInfos for reentrancy
          return this.DtmContainer.CommChannelInfos.Clone().AsReadOnly();
        } catch (Exception ex) {
          throw RuntimeFrameException.GetCausalException(this,
                                                         FrameProjectResources.DTMProxy027, ex);
        }
      }
    }

    public ICommChannelProxyList CommChannels {
      get {
        try {
          return this.DtmContainer.CommChannelProxies;
        } catch (Exception ex) {
          throw RuntimeFrameException.GetCausalException(this,
                                                         FrameProjectResources.DTMProxy027, ex);
        }
      }
    }

    public bool HasBlocks {
      get { return (this.Blocks != null) ? (this.Blocks.Count() > 0) : false; }
    }


    /// <summary>
    /// Gets the DTM state.
    /// </summary>
    public DTMStateEnum DTMState {
      get {
        if (this.DtmContainer != null) {
          return _dtmContainer.DTMState;
        }

        // After Dispose the container is null, so the state reads as destroyed instead of
        // throwing.
        return DTMStateEnum.destroyed;
      }
    }

    public IDtm FDTDTM {
      get {
        if (this.DtmContainer == null || this.DtmContainer.Dtm == null) {
          return null;
        }

        return this.DtmContainer.Dtm;
      }
    }

    #region Not IDtmProxyBase members

    /// <summary>
    /// True when the DTM supports the <see cref="IInstanceData"/> interface, False otherwise.
    /// </summary>
    public bool DtmSupportsInstanceData {
      get {
        return this.DtmContainer.Dtm.InstanceData != null;
      }
    }

    /// <summary>
    /// True when the DTM supports the <see cref="IDeviceData"/> interface, False otherwise.
    /// </summary>
    public bool DtmSupportsDeviceData {
      get {
        return this.DtmContainer.Dtm.DeviceData != null;
      }
    }

    #endregion

    private Fdt2DtmContainer DtmContainer {
      get { return _dtmContainer; }
    }

    private bool GetDataInfoIsActive { get; set; }
    private bool ReadDeviceDataIsActive { get; set; }
    private bool WriteDeviceDataIsActive { get; set; }

    private IAsyncResult GetDataInfoAsyncResult { get; set; }
    private IAsyncResult ReadDeviceDataAsyncResult { get; set; }
    private IAsyncResult WriteDeviceDataAsyncResult { get; set; }

    #endregion


    #region IDTMProxyBase Interface implementation

    /// <summary>
    /// Must be called exactly once, with a non-null container, before any other member is used. A
    /// second call throws. The reference holder keeps the container alive until Dispose.
    /// </summary>
    public void Init(Fdt2DtmContainer dtmContainer, DtmList dtmList, DtmTopology topology) {
      if (dtmContainer == null) {
        throw new ArgumentNullException("dtmContainer");
      }

      if (_dtmContainer != null) {
        throw new InvalidOperationException("The Fdt2DtmProxy has already been initialized.");
      }

      _dtmContainer = dtmContainer;
      // Taking the reference holder before registering for events ties the container's lifetime to
      // this proxy.
      _containerHolder = new ReferenceHolder(this.DtmContainer.ClientReferences, this, "Init");

      _dtmId = _dtmContainer.DtmId;

      _dtmList = dtmList;
      _topology = topology;

      this.RegisterForDtmContainerEvents(this.DtmContainer.Events);

      LogDtmEvent(LogEventTypeEnum.intern, RuntimeFrameResources.InitializeDtmProxy);
    }

    public void Save() {
      // Nothing is needed because the topology is saved always by the topology itself.
    }

    public void SetChildBusAddresses(FdtList<DeviceAddressInfo> addressList,
    SetDeviceAddressMethod setAddressMode) {
      if (addressList == null) {
        throw new ArgumentNullException("addressList");
      }

      if (addressList.Count == 0) {
        throw new DTMAddressSettingException(this, this.DTMID,
                                             FrameProjectResources.DTMProxy012);
      }

      try {
        // Groups the requested addresses by the communication channel through which each child
        // hangs under this DTM, so each channel receives one batch call. Null entries are skipped.
        var addressLists = new Dictionary<string, FdtList<DeviceAddressInfo>>();
        foreach (var deviceAddressInfo in addressList) {
          if (deviceAddressInfo == null) {
            continue;
          }

          // A system tag missing from the topology makes this lookup fail, and the whole call is
          // then reported as DTMProxy013.
          var node = (IDTMTopologyNode)_topology.AllNodes[
                     GuidConverter.GuidToString(deviceAddressInfo.DtmSystemTag)];
          var commChannelId = node.GetCommChannelID(this.DTMID);

          FdtList<DeviceAddressInfo> partialList;
          if (!addressLists.ContainsKey(commChannelId)) {
            partialList = new FdtList<DeviceAddressInfo>();
            addressLists.Add(commChannelId, partialList);
          } else {
            partialList = addressLists[commChannelId];
          }
          partialList.Add(deviceAddressInfo);
        }

        // Channels are processed one after another. A failure on one channel leaves any channels
        // already done with their addresses set.
        foreach (var commChannelId in addressLists.Keys) {
          var partialList = addressLists[commChannelId];
          var commChannelProxy = (IFDT2CommChannelProxy)this.CommChannels[commChannelId];

          SetChildrenAddresses(commChannelProxy, setAddressMode, partialList);
        }

        // Save does nothing, so the change is persisted only by the topology.
        this.Save();
      } catch (Exception ex) {
        throw RuntimeFrameException.GetCausalException(this,
                                                       FrameProjectResources.DTMProxy013, ex);
      }
    }

    public bool ExecuteDefaultFunction() {
      var defaultFunction = this.GetDefaultFunction();
      if (defaultFunction == null) {
        return false;
      }

      var uiFunction = defaultFunction as UiFunction;
      if (uiFunction != null) {
        this.DtmContainer.ExecuteUiFunction(uiFunction);
        return true;
      }

      var commandFunction = defaultFunction as CommandFunction;
      if (commandFunction != null) {
        this.ExecuteCommandFunction(commandFunction, CreateMandatoryFunctionArguments(commandFunction));
        return true;
      }

      return false;
    }

    public bool OpenGUI(bool modal) {
      // retrieve the default function
      var defaultFunction = this.GetDefaultFunction();
      var uiFunction = defaultFunction as UiFunction;
      if (uiFunction == null) {
        return false;
      }

      // And execute it
      this.DtmContainer.ExecuteUiFunction(uiFunction, modal);
      return true;
    }

    public bool OpenGUI(ApplicationId applicationId) {
      // Get the function corresponding to this application id
      var function = GetUiFunction(applicationId);
      if (function == null) {
        return false;
      }

      // Execute it
      this.DtmContainer.ExecuteUiFunction(function);
      return true;
    }

    public bool OpenGUI(ApplicationId applicationId, bool modal) {
      // Get the function corresponding to this application id
      var function = this.GetUiFunction(applicationId);
      if (function == null) {
        return false;
      }

      // And execute it
      this.DtmContainer.ExecuteUiFunction(function, modal);
      return true;
    }

    public void CloseAllGUIs() {
      this.DtmContainer.CloseAllGuis(true, false);
    }

    /// <summary>
    /// Execute the specified function.
    /// </summary>
    /// <param name="functionItem"></param>
    /// <returns></returns>
    public Guid ExecuteFunction(FunctionItem functionItem) {
      // Command functions run with their mandatory arguments filled with default values. Document
      // functions return Guid.Empty. Only UI functions return the id the container assigns. Any
      // other item type is ignored and also returns Guid.Empty.
      if (functionItem == null) {
        throw new ArgumentNullException("functionItem");
      }

      var retVal = Guid.Empty;

      if (functionItem is CommandFunction) {
        var commandFunction = (CommandFunction)functionItem;

        var arguments = CreateMandatoryFunctionArguments(commandFunction);

        this.ExecuteCommandFunction(commandFunction, arguments);

      } else if (functionItem is DocumentFunction) {
        try {
          var documentFunction = (DocumentFunction)functionItem;
          ExecuteDocumentFunction(documentFunction);
        } catch (Exception ex) {
          throw new DTMException(this, this.DtmContainer.DtmId,
                                 "The requested  document could not be opened.", ex);
        }

      } else if (functionItem is UiFunction) {
        var uiFunction = (UiFunction)functionItem;

        retVal = this.DtmContainer.ExecuteUiFunction(uiFunction);
      }

      return retVal;
    }

    /// <summary>
    /// Executes the specified CommandFunction using the supplied functionArguments.
    /// </summary>
    /// <param name="commandFunction">
    ///   An instance of <see cref="CommandFunction"/> or <see cref="UiFunction"/> that describes the function to be executed.
    /// </param>
    /// <param name="functionArguments">
    /// A list of <see cref="FunctionArgument"/> objects containing the values describing the function arguments.
    /// </param>
    public void ExecuteCommandFunction(ExecutableFunction commandFunction,
                                       FdtList<FunctionArgument> functionArguments) {
      if (commandFunction == null) {
        throw new ArgumentNullException("commandFunction");
      }

      // UI functions are validated against their Parameters list. Command functions are validated
      // against InputArguments.
      if (commandFunction is CommandFunction) {
        var function = (CommandFunction)commandFunction;

        ValidateMandatoryFunctionParameters(function.InputArguments, functionArguments);

        DtmContainer.ExecuteCommandFunction(function, functionArguments);

      } else if (commandFunction is UiFunction) {
        var uiCommandFunction = (UiFunction)commandFunction;

        ValidateMandatoryFunctionParameters(uiCommandFunction.Parameters, functionArguments);

        this.DtmContainer.ExecuteUiCommandFunction(uiCommandFunction,
                                                   functionArguments);
      } else {
        throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidCommandFunction,
                                    "commandFunction");
      }
    }

    public string GetReport(int reportId, Uri directoryPath) {
      if (directoryPath == null) {
        throw new ArgumentNullException("directoryPath");
      }
      return DtmContainer.GetReport(reportId, directoryPath);
    }

    public void GoOnline(ConnectMode connectMode) {
      this.GoOnline(connectMode, string.Empty);
    }

    /// <summary>
    /// DTMExceptions are logged and rethrown unchanged. Any other exception is wrapped with the
    /// DTMProxy029 message.
    /// </summary>
    public void GoOnline(ConnectMode connectMode, string parentNodeId) {
      try {
        _dtmContainer.GoOnline(connectMode, parentNodeId);
      } catch (DTMException) {
        LogDtmEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy029);
        throw;
      } catch (Exception ex) {
        throw RuntimeFrameException.GetCausalException(this,
                                                       FrameProjectResources.DTMProxy029, ex);
      }
    }

    /// <summary>
    /// Going offline is delegated to the topology, not to the container, so the topology can handle
    /// connections that depend on this DTM.
    /// </summary>
    public void GoOffline(bool forced) {
      try {
        _topology.SetDtmOffline(this.DTMID, forced);
      } catch (DTMException) {
        LogDtmEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy030);
        throw;
      } catch (Exception ex) {
        throw RuntimeFrameException.GetCausalException(this,
                                                       FrameProjectResources.DTMProxy030, ex);
      }
    }

    public void UploadParameters() {
      _dtmContainer.UploadParameters();
    }

    public void DownloadParameters() {
      _dtmContainer.DownloadParameters();
    }

    public bool CancelOperation() {
      return _dtmContainer.CancelOperation();
    }

    /// <summary>
    /// Invoke the DTM function Scan hardware. 
    /// The DTM may also decide to damp the scan process and will call the 
    ///   DTMCallback.SearchDevice independently of the ScanHardware call.
    /// </summary>
    /// <param name="callback"></param>
    public void ScanHardware(DTMScanResultHandler callback) {
      if (callback == null) {
        throw new ArgumentNullException("callback", FrameProjectResources.DTMProxy070);
      }

      _dtmContainer.ScanHardware(callback);
    }

    /// <summary>
    /// Cancels a background device scan in progress.
    /// </summary>
    /// <returns></returns>
    public bool CancelScanHardware() {
      return _dtmContainer.CancelScanHardware();
    }

    /// <summary>
    /// Sets the specified child items (modules, sub-DTMs) to the specified addresses.
    /// </summary>
    /// <param name="childIDs">A string array containing the node Ids of the child items.</param>
    public void SetChildBusAddresses(string[] childIDs) {
      if (childIDs == null) {
        throw new ArgumentNullException("childIDs");
      }

      try {
        bool frameHasGui = _dtmList.FrameHasGui;
        var currentNode = _topology.AllNodes[this.DTMID];

        var msAddressInfos = new Dictionary<string, List<ITopologyNode>>();

        // Compile dictionary of all children, then loop through CommChannels once and use
        // all assigned children for each channel, as opposed to the other way around.
        foreach (var childId in childIDs) {
          var child = _topology.AllNodes[childId];
          var mCommChannel = child.GetCommChannelID(this.DTMID);

          if (!msAddressInfos.ContainsKey(mCommChannel)) {
            msAddressInfos.Add(mCommChannel, new List<ITopologyNode>());
          }
          msAddressInfos[mCommChannel].Add(child);
        }

        var channels = this.CommChannels;
        foreach (IFDT2CommChannelProxy channel in channels) {
          var fdtAddressList = new FdtList<DeviceAddressInfo>();
          SetDeviceAddressMethod setAddressMode;

          if (msAddressInfos.ContainsKey(channel.ChannelID)) {
            // Channels are not touched when no explicit addresses were sent to this DTM.
            foreach (var address in msAddressInfos[channel.ChannelID]) {
              fdtAddressList.Add(new DeviceAddressInfo(GuidConverter.StringToGuid(address.NodeID)));
            }
          }

          // Channels with no assigned children are skipped, so the DTM is never asked to address
          // an empty list.
          if (fdtAddressList.Count == 0)
            continue;
          // A frame with a GUI lets the DTM interact with the user. Otherwise the batch mode is
          // used.
          setAddressMode = (frameHasGui) ? SetDeviceAddressMethod.Interactive :
                                   SetDeviceAddressMethod.Batch;

          SetChildrenAddresses(channel, setAddressMode, fdtAddressList.GetValidList( ));
        }

      } catch (Exception ex) {
        throw RuntimeFrameException.GetCausalException(this,
                                                       FrameProjectResources.DTMProxy013, ex);
      }
    }

    /// <summary>
    /// Gets the bus address of the specified device as needed when creating a new device
    /// in the parent device and setting the bus addresses accordingly.
    /// This is dependent on the type of the device.
    /// If it is a Gateway: The remote address
    /// If it is a simple device: The own address, e.g. PROFIBUS station address, HART address or TCPIP address
    /// </summary>
    /// <param name="protocolId">The GUID of the protocol, the newly created device will be connected to.</param>
    /// <returns>The address to be used for the new device.
    /// This may be empty, in this case the parent DTM will generate a bus address.</returns>
    public string GetMatchingBusAddress(Guid protocolId) {
      // This assumes address info exists with at least one device address. Otherwise it throws a
      // NullReferenceException or an index error, unlike GetCustomBusAddress, which checks both
      // cases.
      var addressInfo = this.GetAddressInfo(protocolId);
      return addressInfo.DeviceAddresses[0].Address;
    }

    public ICommChannelProxy GetCommChannelByChannelId(string channelId) {
      // Returns a clone, so the caller can dispose it without affecting the cached channel proxy.
      // A channel id that is not a Fdt2CommChannelProxy makes the cast throw.
      var commChannel = (Fdt2CommChannelProxy)this.CommChannels[channelId];
      return commChannel.Clone();
    }

    /// <summary>
    /// Gets the custom bus address for the specific protocol.
    /// </summary>
    /// <param name="protocolId">Protocol.</param>
    /// <returns>All available custom addresses for a particular protocol.</returns>
    public ICustomBusAddress GetCustomBusAddress(Guid protocolId) {
      var addressInfo = this.GetAddressInfo(protocolId);
      if (addressInfo == null) {
        throw
          new ArgumentException (
            string.Format (CultureInfo.InvariantCulture, "The DTM does not provide address info for protocol {0}", protocolId), "protocolId");
      }

      var networkData = addressInfo.DeviceAddresses.FirstOrDefault();
      if (networkData == null) {
        throw
          new ArgumentException (
            string.Format (CultureInfo.InvariantCulture, "The DTM does not provide a device address info for protocol {0}", protocolId), "protocolId");
      }

      var provider = IocContainer.Resolve<ICustomBusAddressProvider>();
      return provider.GetBusAddressForFdt2(protocolId, networkData);
    }

    public IEnumerable<BusCategory> GetActiveProtocols() {
      return this.DtmContainer.ActiveProtocols;
    }

    #region System.IDisposable Interface implementation

    /// <summary>
    /// The flag is checked and set under the lock so that only one caller runs the teardown. The
    /// rest of the work runs outside the lock.
    /// </summary>
    public void Dispose() {
      lock (_dtmContainerSync) {
        if (_dtmContainer == null) {
          return;
        }

        // Simply ignore dispose operations while we are already busy with disposing.
        if (_disposing) {
          return;
        }

        _disposing = true;
      }

      // Logging goes through _dtmContainer, so it has to happen before the field is set to null.
      this.LogDtmEvent(LogEventTypeEnum.intern, RuntimeFrameResources.DisposingDtmProxy);

      //we disposed the frame DTM - release the reference count object
      this.UnregisterFromDtmContainerEvents(_dtmContainer.Events);
      _containerHolder.Dispose( );
      // After this point, members that use _dtmContainer or DtmContainer throw a
      // NullReferenceException. The exceptions are DTMState, which reports destroyed, and FDTDTM,
      // which returns null.
      _dtmContainer = null;

      Events.OnDisposed(this);
    }

    #endregion


    #endregion

    #region FDT 1.2.1 specific methods

    public void SetDeviceAddress(Guid protocolId, DeviceAddress deviceAddress) {
      if (deviceAddress == null) {
        throw new ArgumentNullException("deviceAddress");
      }

      try {
        string dtmId = null;
        // dtmId is filled in through the ref parameter with the id of the parent DTM that owns the
        // channel.
        var commChannelId = _topology.GetParentCommChannelId(this.DTMID, ref dtmId);
        // The parent proxy and the cloned channel proxy are opened only for this call and are
        // disposed when the using blocks end.
        using (var parentDtmProxy = _dtmList[dtmId].OpenDTM()) {
          using (var parentCommChannelProxy = (IFDT2CommChannelProxy)
                 parentDtmProxy.GetCommChannelByChannelId(commChannelId)) {
            var deviceAddressInfo = new DeviceAddressInfo {
              DtmSystemTag = this.DtmContainer.SystemTag,
              Address = deviceAddress,
              ProtocolId = protocolId
            };
            var addressInfoList = new FdtList<DeviceAddressInfo> (deviceAddressInfo);

            // the interactive mode is used by DTM developer for testing purpose, it is not used in this method
            this.SetChildrenAddresses(parentCommChannelProxy, SetDeviceAddressMethod.Automatic,
                                      addressInfoList.GetValidList( ));
            this.Save();
          }
        }
      } catch (Exception ex) {
        throw RuntimeFrameException.GetCausalException(this,
                                                       FrameProjectResources.DTMProxy013, ex);
      }
    }

    public AddressInfo GetAddressInfo(Guid protocolId) {
      return this.DtmContainer.DtmData.GetFdt2BusAddress(protocolId);
    }

    public ProcessDataInfo GetProcessDataInfo(Guid protocolId) {
      return this.DtmContainer.GetProcessDataInfo(protocolId);
    }

    #endregion

    #region FDT2 DataAccess: Instance Data Pull Model

    /// <summary>
    /// The client calls GetInstanceDataList or GetInstanceDataListAsync to request the 
    ///   hierarchy of InstanceData objects.
    /// </summary>
    /// <returns></returns>
    public DataInfo GetDtmInstanceDataList() {
      if (!this.DtmSupportsInstanceData) {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported);
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, FrameProjectResources.DTMProxy078);
        return new DataInfo();
      }

      var dtm = this.DtmContainer.Dtm.InstanceData;

      this.LogDtmEvent(LogEventTypeEnum.fdtInfo, FrameProjectResources.DTMProxy079);

      // Begin is followed immediately by End, so this is a blocking call on the caller's thread,
      // and no cancel state is recorded.
      var asyncResult = dtm.BeginGetDataInfo(null, null, null);
      var retVal = dtm.EndGetDataInfo(asyncResult);

      return retVal;
    }

    public FdtList<ResponseInfo> ReadDtmInstanceData(FdtList<ReadRequest> readRequests,
    ProgressCallback<FdtList<ResponseInfo>> progress) {
      if (!this.DtmSupportsInstanceData) {
        var errorMessage = RuntimeFrameResources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported;

        throw new DTMFunctionNotSupportedException(this, this.DTMID, errorMessage);
      }

      var dtm = this.DtmContainer.Dtm.InstanceData;

      this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IInstanceDataBeginReadCall);

      // BeginRead is outside the try, so an invalid-data exception raised by Begin is not turned
      // into an ArgumentException.
      var asyncResult = dtm.BeginRead(readRequests, progress, null, null);

      try {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IInstanceDataEndReadCall);

        var response = dtm.EndRead(asyncResult);
        return response;
      } catch (Fdt.FdtInvalidDataObjectException ex) {
        string errorMessage;
        errorMessage = RuntimeFrameResources.ArgumentExceptionForIDeviceDataEndReadDueToFdtInvalidDataObjectException;

        throw new ArgumentException(errorMessage, "readRequests", ex);
      }
    }



    public FdtList<ResponseInfo> WriteDtmInstanceData(FdtList<WriteRequest> writeRequests,
    ProgressCallback<FdtList<ResponseInfo>> progress) {
      if (!this.DtmSupportsInstanceData) {
        var errorMessage = RuntimeFrameResources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported;

        throw new DTMFunctionNotSupportedException(this, this.DTMID, errorMessage);
      }

      var dtm = this.DtmContainer.Dtm.InstanceData;

      this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IInstanceDataBeginWriteCall);

      // BeginWrite is outside the try block, like BeginRead above. Only failures reported by
      // EndWrite are mapped to ArgumentException.
      var asyncResult = dtm.BeginWrite(writeRequests, progress, null, null);

      try {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IInstanceDataEndWriteCall);

        var response = dtm.EndWrite(asyncResult);
        return response;
      } catch (Fdt.FdtInvalidValueException ex) {
        string errorMessage;
        errorMessage = RuntimeFrameResources.ArgumentExceptionForIDeviceDataEndWriteDueToFdtInvalidValueException;

        throw new ArgumentException(errorMessage, "writeRequests", ex);
      } catch (Fdt.FdtInvalidDataObjectException ex) {
        string errorMessage;
        errorMessage = RuntimeFrameResources.ArgumentExceptionForIDeviceDataEndWriteDueToFdtInvalidDataObjectException;

        throw new ArgumentException(errorMessage, "writeRequests", ex);
      }
    }

    #endregion

    #region FDT2.0 DataAccess: Device Data Optimized Model

    /// <summary>
    /// Gets a list (<see cref="DataInfo"/>?) of device data readable from and writeable to the device (PLC, HMI). 
    /// The device data actually stored at the device (PLC, HMI) may differ from the one stored inside FDT, 
    /// such as a file. Thus, reading device data means "read latest device data from device and display effective data to 
    /// next fieldtool in chain while typically uploading the data from device
    /// </summary>
    /// <param name="progress"></param>
    /// <param name="finished"></param>
    public void ReadDtmDeviceDataList(ProgressCallback progress,
                                      ReadDtmDeviceDataListFinishedHandler finished) {
      if (!this.DtmSupportsDeviceData) {
        string errorMessage = RuntimeFrameResources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;

        throw new DTMFunctionNotSupportedException(this, this.DTMID, errorMessage);
      }

      var dtmDeviceData = this.DtmContainer.Dtm.DeviceData;

      // The user wants to be informed about the execution state changes and when the call ends.
      this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataBeginReadCall);

      // The client's finished handler is passed as the async state. The callback later recovers it
      // from AsyncState and uses it to deliver the result.
      this.GetDataInfoAsyncResult = dtmDeviceData.BeginGetDataInfo(
                 progress,
                 this.DeviceDataGetDataInfoAsyncCallback,
                 finished);

      // The flag is set only after Begin returns. A callback that completes synchronously inside
      // Begin clears the flag first, and this line then sets it back to true, leaving it stuck
      // until another callback runs.
      this.GetDataInfoIsActive = true;
    }

    /// <summary>
    /// Reads all device data specified in the read requests. 
    /// The operation is governed by the major (request can't be fulfilled on any data in read requests) 
    /// and minor revisions (revisions prior acceditation won't be checked) of the device data.
    /// </summary>
    /// <param name="readRequests"></param>
    /// <param name="progress"></param>
    /// <param name="finished"></param>
    public void ReadDtmDeviceData(FdtList<ReadRequest> readRequests,
                                  ProgressCallback<FdtList<ResponseInfo>> progress,
                                  ReadDtmDeviceDataFinishedHandler finished) {
      if (!this.DtmSupportsDeviceData) {
        string errorMessage = RuntimeFrameResources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;

        throw new DTMFunctionNotSupportedException(this, this.DTMID, errorMessage);
      }

      var dtmDeviceData = this.DtmContainer.Dtm.DeviceData;

      // The user wants to be informed about the execution state changes and when the call ends.
      this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataBeginReadCall);

      this.ReadDeviceDataAsyncResult = dtmDeviceData.BeginRead(
                 readRequests, progress,
                 this.DeviceDataReadAsyncCallback, finished);

      // Same ordering as GetDataInfo: a synchronous completion inside BeginRead leaves this flag
      // set afterwards.
      this.ReadDeviceDataIsActive = true;
    }

    /// <summary>
    /// Writes all device data specified in the write requests to device. 
    /// The client must ensure that all BLOBs are accredited prior to writing else write fails.     
    /// </summary>
    /// <param name="writeRequests"></param>
    /// <param name="progress"></param>
    /// <param name="finished"></param>
    public void WriteDtmDeviceData(FdtList<WriteRequest> writeRequests,
                                   ProgressCallback<FdtList<ResponseInfo>> progress,
                                   WriteDtmDeviceDataFinishedHandler finished) {
      if (!this.DtmSupportsDeviceData) {
        string errorMessage = RuntimeFrameResources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;

        throw new DTMFunctionNotSupportedException(this, this.DTMID, errorMessage);
      }

      var dtmDeviceData = this.DtmContainer.Dtm.DeviceData;

      // The user wants to be informed about the execution state changes and when the call ends.
      this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataBeginWriteCall);

      this.WriteDeviceDataAsyncResult = dtmDeviceData.BeginWrite(
                 writeRequests, progress,
                 this.DeviceDataWriteAsyncCallback, finished);

      // Same ordering as GetDataInfo: a synchronous completion inside BeginWrite leaves this flag
      // set afterwards.
      this.WriteDeviceDataIsActive = true;
    }

    /// <summary>
    /// Cancel a previously method execution within ReadDeviceDataList, ReadDeviceData or WriteDeviceData.
    /// Cancel, no status. Check by provided callback.
    /// </summary>
    public void CancelDtmDeviceDataOperation() {
      if (!this.DtmSupportsDeviceData) {
        string errorMessage = RuntimeFrameResources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;

        throw new DTMFunctionNotSupportedException(this, this.DTMID, errorMessage);
      }

      var dtmDeviceData = this.DtmContainer.Dtm.DeviceData;

      // Only one operation is cancelled per call, checked in the order GetDataInfo, Read, Write.
      // If several flags are set, a later one needs another call.
      if (this.GetDataInfoIsActive) {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataCancelGetDataInfoCall);

        // The flag is cleared later by the async callback, not here. A second cancel call made
        // before that callback runs targets the same operation again.
        dtmDeviceData.CancelGetDataInfo(this.GetDataInfoAsyncResult);

        return;
      }

      if (this.ReadDeviceDataIsActive) {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataCancelReadCall);

        dtmDeviceData.CancelRead(this.ReadDeviceDataAsyncResult);

        return;
      }

      if (this.WriteDeviceDataIsActive) {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataCancelWriteCall);

        dtmDeviceData.CancelWrite(this.WriteDeviceDataAsyncResult);

        return;
      }

      // No operation active to be canceled.
      throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionNoReadingNorWritingDeviceDataOperationRunning);
    }

    #endregion

    #region Local Methods

    /// <summary>
    /// Builds one argument for each non-optional input parameter, filled with its declared default
    /// value. Optional parameters are left out.
    /// </summary>
    private static FdtList<FunctionArgument> CreateMandatoryFunctionArguments(CommandFunction commandFunction) {
      var arguments = new FdtList<FunctionArgument>();

      if (commandFunction.InputArguments != null) {
        foreach (var parameterDescription in commandFunction.InputArguments) {
          if (!parameterDescription.IsOptional) {
            arguments.Add(new FunctionArgument(parameterDescription.Id,
                                              parameterDescription.DefaultValue));
          }
        }
      }

      return arguments.GetValidList( );
    }

    /// <summary>
    /// Compares the supplied functionParameters list to the actualArguments list to ensure
    /// that all mandatory parameters are present.
    /// </summary>
    /// <param name="functionParameters"></param>
    /// <param name="actualArguments"></param>
    private static void ValidateMandatoryFunctionParameters(FdtList<FunctionArgumentDescription> functionParameters,
    FdtList<FunctionArgument> actualArguments) {
      // No functionParameters defined, assume no mandatory parameters.
      if (functionParameters == null) {
        return;
      }

      // These are all the mandatory ids. They count as missing only if the check below cannot find
      // them in actualArguments.
      var missingMandatoryParams = functionParameters
        .Where(parameter => parameter.IsOptional == false)
        .Select(parameter => parameter.Id)
        .ToList();

      if (missingMandatoryParams.Count != 0) {
        // A null argument list is accepted only when the function declares no mandatory
        // parameters.
        if (actualArguments == null) {
          // The actual argument list is null, so our mandatory parameter(s) are missing.
          throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionLostMandatoryFunctionArguments);
        }

        if (missingMandatoryParams.Any(id => actualArguments.Exists(p => p.Id == id) == false)) {
          // We are missing one or more of the mandatory parameters.
          throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionLostMandatoryFunctionArguments);
        }
      }
    }


    /// <summary>
    /// Runs the DTM's asynchronous SetChildrenAddresses on the channel's sub-topology and blocks
    /// the calling thread until the completion callback signals the wait event. There is no
    /// timeout, so a DTM that never completes the call keeps this thread waiting for good. Failing
    /// results are gathered and thrown together in a single DTMAddressSettingException, while Ok
    /// and Cancel results are only logged.
    /// </summary>
    private void SetChildrenAddresses(IFDT2CommChannelProxy channelProxy,
    SetDeviceAddressMethod setAddressMode,
    FdtList<DeviceAddressInfo> addressesToSet) {
      var channel = channelProxy.FDTChannel;
      var subTopology = channel.SubTopology;
      if (subTopology == null) {
        throw new DTMFunctionNotSupportedException(
                    this, this.DTMID, RuntimeFrameResources.FdtDeviceTypeNotSupportedExceptionCommunicationChannelDoesNotSupportSubTopologyInterface);
      }

      try {
        this.LogDtmEvent ( LogEventTypeEnum.fdtInfo, FrameProjectResources.DTMProxy076);

        #region Using DynamicWaitEvent
        using ( var dynamicWaitEvent = new DynamicWaitEvent( true, false)) {
          // The wait event travels as the async state, so the completion lambda can signal it
          // without capturing a local. EndSetChildrenAddresses runs only after that signal has
          // arrived.
          var asyncResult = subTopology.BeginSetChildrenAddresses ( addressesToSet, setAddressMode,
                                                                   null,
                                                                   ar => {
            (( DynamicWaitEvent)ar.AsyncState).Set ( );
          }
          ,dynamicWaitEvent);

          // Block until signaled, -1 = infinite wait w/o timeout.
          dynamicWaitEvent.Wait ( -1);

          var setResults = subTopology.EndSetChildrenAddresses ( asyncResult);
          #endregion

          // A null or empty result list is logged as a warning but not treated as a failure, so
          // the caller sees success.
          if (setResults == null || setResults.Count == 0) {
            var details = string.Format(CultureInfo.InvariantCulture,
                                        "ISubTopology.EndSetChildrenAddresses() returned empty result.");
            this.LogDtmEvent(LogEventTypeEnum.warning, details);
            return;
          }

          var localErrors = new List<DTMAddressSettingException.AddressSettingErrorInfo>();
          foreach (var setResult in setResults) {
            var localError = this.HandleSetChildAddressResult(setResult);
            if (localError != null) {
              localErrors.Add(localError);
            }
          }

          if (localErrors.Count > 0) {
            throw new DTMAddressSettingException(
              this, this.DTMID, FrameProjectResources.DTMProxy077,
              localErrors.ToArray());
          }
        }
      } catch (DTMAddressSettingException) {
        throw;
      } catch (Exception ex) {
        throw new DTMAddressSettingException(this, this.DTMID, FrameProjectResources.DTMProxy013, null, ex);
      }
    }

    /// <summary>
    /// Maps one per-child result to a log entry, and returns error info only for the three error
    /// outcomes. Cancel and Ok return null, so a cancelled child never makes the batch fail. An
    /// unknown enum value throws NotSupportedException.
    /// </summary>
    private DTMAddressSettingException.AddressSettingErrorInfo HandleSetChildAddressResult(
    DeviceAddressInfo deviceAddressInfo) {
      var systemTag = deviceAddressInfo.DtmSystemTag;
      // "D" formats the Guid as 32 digits with hyphens and no braces.
      var systemTagString = systemTag.ToString( "D");
      var settingResult = deviceAddressInfo.SettingResultInformation;

      bool isWarning;
      string logMessage;
      switch (settingResult) {
        case DeviceAddressSettingResult.DtmSpecificError:
          isWarning = true;
          logMessage =
            string.Format(CultureInfo.InvariantCulture,
                          "Set address got DTM Specific Error for child DTM [{0}]", systemTagString);
          break;
        case DeviceAddressSettingResult.Error:
          isWarning = true;
          logMessage =
            string.Format(CultureInfo.InvariantCulture,
                          "Set address failed for child DTM [{0}]", systemTagString);
          break;
        case DeviceAddressSettingResult.ErrorDuplicatedAddress:
          isWarning = true;
          logMessage =
            string.Format(CultureInfo.InvariantCulture,
                          "Set address failed because of duplicated address for child DTM [{0}]", systemTagString);
          break;
        case DeviceAddressSettingResult.Cancel:
          isWarning = false;
          logMessage =
            string.Format(CultureInfo.InvariantCulture,
                          "Set address canceled for child DTM [{0}]", systemTagString);
          break;
        case DeviceAddressSettingResult.Ok:
          isWarning = false;
          logMessage =
            string.Format(CultureInfo.InvariantCulture,
                          "Set address succeed for child DTM [{0}]", systemTagString);
          break;
        default:
          throw new NotSupportedException("Not supported value of enum " + settingResult.GetType().FullName);
      }

      this.LogDtmEvent(isWarning ? LogEventTypeEnum.warning : LogEventTypeEnum.info,
                       logMessage);

      if (!isWarning) {
        return null;
      }

      return new DTMAddressSettingException.AddressSettingErrorInfo(settingResult.ToString(), deviceAddressInfo.ErrorDescription, systemTagString);
    }

    /// <summary>
    /// Checks, if the DTM is online and calls "GoOnline" if it is not.
    /// This is called before every online function (device status, read parameters, ...), which needs a connection to the device.
    /// </summary>
    private void EnsureDtmHasConnectionToDevice() {
      // Goes online in AccessOperating mode, with no parent node id, when the DTM is not already
      // online.
      if (this.IsOnline) {
        return;
      }

      this.GoOnline(ConnectMode.AccessOperating);
    }

    private void ExecuteDocumentFunction(DocumentFunction documentFunction) {
      this.DtmContainer.ExecuteDocumentFunction(documentFunction);
    }

    /// <summary>
    /// The default id is converted to a string by DefaultFunctionId and parsed back to an int here.
    /// A missing or unparsable id yields null, so no function is executed.
    /// </summary>
    private ExecutableFunction GetDefaultFunction() {
      var functionInfo = DTMFunctions;
      if (functionInfo == null) {
        return null;
      }

      var functionIdString = DefaultFunctionId;
      if (string.IsNullOrEmpty(functionIdString)) {
        return null;
      }

      int functionId;
      if (!int.TryParse(functionIdString, out functionId)) {
        return null;
      }

      return FindFunctionById(functionId, functionInfo.FunctionItems);
    }

    /// <summary>
    /// Searches depth-first through nested function groups and returns the first executable
    /// function whose id matches.
    /// </summary>
    private ExecutableFunction FindFunctionById(int functionId, IEnumerable<FunctionItem> functions) {
      foreach (var functionItem in functions) {
        var function = functionItem as ExecutableFunction;
        if (function != null) {
          if (function.FunctionId != functionId) {
            continue;
          }

          return function;
        }

        var group = functionItem as FunctionGroup;
        if (group != null) {
          var foundFunction = FindFunctionById(functionId, group.FunctionItems);
          if (foundFunction != null) {
            return foundFunction;
          }
        }
      }

      return null;
    }

    private UiFunction GetUiFunction(ApplicationId applicationId) {
      var functionInfo = this.DTMFunctions;

      if (functionInfo == null) {
        return null;
      }

      UiFunction uiFunction = null;

      // Only the top-level items are searched. A UI function nested inside a group is not found by
      // application id.
      foreach (var childFunction in functionInfo.FunctionItems) {
        var function = childFunction as UiFunction;

        if (function != null) {
          if (function.ApplicationId != null) {
            if (function.ApplicationId.Value == applicationId) {
              uiFunction = function;
              break;
            }
          }
        }
      }

      return uiFunction;
    }


    #region DeviceData Async callbacks

    /// <summary>
    /// Async callback for IDeviceData BeginGetDataInfo method. The AsyncState of the params IAsyncResult
    /// holds a delegate to which the acquired DeviceData.DataInfo will be passed to (by us). 
    /// This delegate is provided by the client itself.
    /// </summary>
    /// <param name="asyncResult"></param>
    private void DeviceDataGetDataInfoAsyncCallback(IAsyncResult asyncResult) {
      // When the state is not the expected handler, this returns before EndGetDataInfo. The active
      // flag then stays true, because the finally block below is never entered.
      var eventHandler = asyncResult.AsyncState as ReadDtmDeviceDataListFinishedHandler;
      if (eventHandler == null) {
        return;
      }

      try {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataEndReadCall);

        // Only cancellation and FdtException are turned into a result here. Any other exception
        // escapes from the callback after the finally block clears the flag. Unlike the read and
        // write callbacks, the stored IAsyncResult is not reset to null.
        var dataInfo = this.DtmContainer.Dtm.DeviceData.EndGetDataInfo(asyncResult);
        var response = new AsyncOperationResult<DataInfo>(dataInfo);

        eventHandler(this.DTMID, response);
      } catch (FdtOperationCancelledException) {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataEndGetDataInfoIsCanceled);

        // A result built with no data and no exception stands for cancellation.
        var response = new AsyncOperationResult<DataInfo>();
        eventHandler(this.DTMID, response);
      } catch (FdtException ex) {
        var response = new AsyncOperationResult<DataInfo>(ex);
        eventHandler(this.DTMID, response);
      } finally {
        this.GetDataInfoIsActive = false;
      }
    }

    /// <summary>
    /// Async callback for IDeviceData BeginRead method. The AsyncState of the params IAsyncResult
    /// holds a delegate to which the list of  DeviceData.ResponseInfo will be passed to (by us). 
    /// This delegate is provided by the client itself.
    /// </summary>
    /// <param name="asyncResult"></param>
    private void DeviceDataReadAsyncCallback(IAsyncResult asyncResult) {
      // The result is built first and the state flags are reset in finally before the client
      // handler runs. This lets the handler start a new read without being rejected as a
      // still-running operation. Every exception type becomes a result, so nothing escapes the
      // callback.
      AsyncOperationResult<FdtList<ResponseInfo>> response;

      try {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataEndReadCall);

        var responseInfoList = this.DtmContainer.Dtm.DeviceData.EndRead(asyncResult);
        response = new AsyncOperationResult<FdtList<ResponseInfo>>(responseInfoList);
      } catch (FdtOperationCancelledException) {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, "IDeviceData.BeginRead has been canceled.");

        response = new AsyncOperationResult<FdtList<ResponseInfo>>();
      } catch (FdtException ex) {
        response = new AsyncOperationResult<FdtList<ResponseInfo>>(ex);
      } catch (Exception ex) {
        var fex = new RuntimeFrameException(this,
                                   "Got unexpected error during read device data from a FDT2 DTM. See inner exception for more details.",
                                   ex);

        response = new AsyncOperationResult<FdtList<ResponseInfo>>(fex);
      } finally {
        this.ReadDeviceDataAsyncResult = null;
        this.ReadDeviceDataIsActive = false;
      }

      var eventHandler = asyncResult.AsyncState as ReadDtmDeviceDataFinishedHandler;
      if (eventHandler != null) {
        eventHandler(this.DTMID, response);
      }
    }

    /// <summary>
    /// Async callback for IDeviceData BeginWrite method. The AsyncState of the params IAsyncResult
    /// holds a delegate to which the list of  DeviceData.ResponseInfo will be passed to (by us). 
    /// This delegate is provided by the client itself.
    /// </summary>
    /// <param name="asyncResult"></param>
    private void DeviceDataWriteAsyncCallback(IAsyncResult asyncResult) {
      // Same order as the read callback: the outcome is captured and the write state is cleared
      // before the client handler is invoked.
      AsyncOperationResult<FdtList<ResponseInfo>> response;

      try {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IDeviceDataEndWriteCall);

        var responseInfoList = this.DtmContainer.Dtm.DeviceData.EndWrite(asyncResult);
        response = new AsyncOperationResult<FdtList<ResponseInfo>>(responseInfoList);
      } catch (FdtOperationCancelledException) {
        this.LogDtmEvent(LogEventTypeEnum.fdtInfo, "IDeviceData.BeginWrite has been canceled.");

        response = new AsyncOperationResult<FdtList<ResponseInfo>>();
      } catch (FdtException ex) {
        response = new AsyncOperationResult<FdtList<ResponseInfo>>(ex);
      } catch (Exception ex) {
        var fex = new RuntimeFrameException(this,
                                   "Got unexpected error during write device data to a FDT2 DTM. See inner exception for more details.",
                                   ex);

        response = new AsyncOperationResult<FdtList<ResponseInfo>>(fex);
      } finally {
        this.WriteDeviceDataAsyncResult = null;
        this.WriteDeviceDataIsActive = false;
      }

      var eventHandler = asyncResult.AsyncState as WriteDtmDeviceDataFinishedHandler;
      if (eventHandler != null) {
        eventHandler(this.DTMID, response);
      }
    }

    #endregion

    private void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
    {
      this._dtmContainer.LogDtmEvent ( eventType, message, parameters);
    }

    #endregion
  }
}
