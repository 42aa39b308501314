/*
 * Adapts one FDT3 DTM, held in an IDtmContainerFdt3, to the runtime's DTM proxy interface. Most
 * properties and operations pass straight to the container, while the topology and DTM list are
 * used to route bus address setting to the right communication channel. Init must run once before
 * anything else, since nearly every member reads the container it stores, and Dispose unhooks the
 * container events, releases the reference holder and drops the container. Device data reads,
 * writes and data info requests start with Begin calls whose completion callbacks hand an
 * AsyncOperationResult to the caller's handler, and three flags with stored async results let
 * CancelDtmDeviceDataOperation stop whichever one is pending. Address setting waits for the
 * sub-topology's asynchronous call and turns rejected addresses into a DTMAddressSettingException.
 */
namespace MelmeNix.DtmRuntime.Fdt3.Project
{
  using System;
  using System.Collections.Generic;
  using System.Diagnostics;
  using System.Linq;
  using MelmeNix.Runtime;
  using MelmeNix.Runtime.Callbacks;
  using MelmeNix.Runtime.Exceptions;
  using MelmeNix.Runtime.Utilities;
  using MelmeNix.Runtime.Utilities.Fdt3;
  using MelmeNix.DtmRuntime.Fdt3;
  using MelmeNix.DtmRuntime.Fdt3.Registry;
  using MelmeNix.DtmRuntime.Fdt3.Resources;
  using Fdt;
  using Fdt.Communication;
  using Fdt.Dtm;
  using Fdt.Dtm.DataAccess;
  using Fdt.Dtm.Functions;
  using Fdt.Dtm.IO;
  using Fdt.Dtm.Network;
  using Fdt.Dtm.Reporting;
  using System.Globalization;
  using ApplicationId = Fdt.Dtm.Functions.ApplicationId;
  using InternalModuleInfo = MelmeNix.DtmRuntime.Fdt3.InternalModuleInfo;
  
  
  /// <summary>
  /// Implements the FDT3 DTM proxy.
  /// </summary>    
  internal class DtmProxyFdt3 : DtmProxyBase, IFdt3DtmProxy
  {
    /// <summary>
    /// Object used to synchronize calls that access the sharedObject.
    /// </summary>
    private readonly object padlock = new object();
    
    
    /// <summary>
    /// Set true when proxy has been disposed
    /// </summary>
    private bool proxyDisposed;  
    
    /// <summary>
    /// The IDtmContainerFdt3 instance.
    /// </summary>
    private IDtmContainerFdt3 dtmContainer;
    
    /// <summary>
    /// List of available DTMs.
    /// </summary>
    private IDtmRuntimeDtmList dtmList;
    
    /// <summary>
    /// The topology of the project.
    /// </summary>
    private IDtmRuntimeTopology dtmTopology;
    
    /// <summary>
    /// The ID of the DTM.
    /// </summary>
    private string dtmID;
    
    /// <summary>
    /// The reference holder for the DTM instance.
    /// </summary>
    private ReferenceHolder dtmReferenceHolder;
    
    /// <summary>
    /// Set true when the <seealso cref="M:IData.BeginGetDataInfo"/> method has been called and the operation has not yet been finished. 
    /// The value is set to <c>false</c> after the <seealso cref="M:IData.EndGetDataInfo"/> method has been called.
    /// </summary>
    private bool dtmDeviceDataInfoRequested;
    
    /// <summary>
    /// Set true when the <seealso cref="M:IData.BeginRead"/> method has been called and the operation has not yet been finished.
    /// The value is set to <c>false</c> after the <seealso cref="M:IData.EndRead"/> method has been called.
    /// </summary>
    private bool dtmDeviceDataRead;
    
    /// <summary>
    /// Set true when the <seealso cref="M:IData.BeginWrite"/> method has been called and the operation has not yet been finished.
    /// The value of the variable is set to <c>false</c> after the <seealso cref="M:IData.EndWrite"/> method
    /// has been called.
    /// </summary>
    private bool dtmDeviceDataWritten;
    
    /// <summary>
    /// Is used to wait for the read DTM device data operation to complete or to cancel the operation when 
    /// the timeout expired.
    /// </summary>
    private IAsyncResult readDeviceDataAsyncResult;
    
    /// <summary>
    /// Is used to wait for the write DTM device data operation to complete or to cancel the operation when 
    /// the timeout expired.
    /// </summary>
    private IAsyncResult writeDeviceDataAsyncResult;
    
    /// <summary>
    /// Is used to wait for the read info DTM device data operation to complete execution or to cancel the operation when 
    /// the timeout expired.
    /// </summary>
    private IAsyncResult readInfoDeviceDataAsyncResult;
    
    
    /// <summary>
    /// Initializes a new instance of the <see cref="DtmProxyFdt3"/> class.
    /// </summary>
    /// <param name="baseAspectsFdt3">
    /// A class providing aspects of this class like logging.
    /// </param>
    public DtmProxyFdt3(IBaseAspects baseAspectsFdt3)
      : base(baseAspectsFdt3)
    {
      // Every device-data operation starts idle; the Begin calls below set a flag and store their
      // IAsyncResult, and the completion callbacks clear them again, which
      // CancelDtmDeviceDataOperation relies on to know what to cancel.
      this.dtmDeviceDataInfoRequested = false;
      this.readDeviceDataAsyncResult = null;
      this.dtmDeviceDataRead = false;
      this.writeDeviceDataAsyncResult = null;
      this.dtmDeviceDataWritten = false;
      this.readInfoDeviceDataAsyncResult = null;
    }
    
    
    /// <inheritdoc/>
    public string DTMID
    {
      get
      {
        // dtmID is assigned only in Init, so reading the id before Init throws here; Dispose does
        // not clear dtmID.
        if (this.dtmID == null)
        {
          throw new InvalidOperationException(Fdt3Resources.DtmProxyAlreadyHasBeenDisposed);
        }
  
        return this.dtmID;
      }      
    }
    
    /// <inheritdoc/>
    public string TAG
    {
      get { return this.DtmContainer.DtmTag; }
      set
      {
        // Null and empty tags are both rejected before reaching the container, but with different
        // exception types: null gives ArgumentNullException, an empty string gives
        // ArgumentException.
        if (string.IsNullOrEmpty(value))
        {
          if (value == null)
          {
            throw new ArgumentNullException("value", DtmRuntimeFdt3Resources.InvalidDtmTag);
          }
          
          throw new ArgumentException(DtmRuntimeFdt3Resources.InvalidDtmTag, "value");
        }
        
        this.DtmContainer.DtmTag = value;
      }
    }
    
    
    /// <inheritdoc/>
    public DeviceStatus DeviceStatus
    {
      get
      {
        // OnlineOperations is null for a DTM without online access; that case is logged and the
        // getter returns null instead of throwing.
        var fdtDtm = this.DtmContainer.Dtm.OnlineOperations;
        
        if (fdtDtm == null)
        {
          this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DTMProxy075);
          return null;
        }
        
        // Reading the status needs a connection, so an offline DTM is first brought online in
        // ConnectMode.Basic through GoOnline, whose exceptions leave this getter.
        this.ConnectIfNotOnline();
        
        // No progress callback, completion callback or state is passed, and EndReadDeviceStatus is
        // called right away, which under the Begin/End pattern makes this getter wait for the
        // status.
        var asyncResult = fdtDtm.BeginReadDeviceStatus(null, null, null);
        
        return fdtDtm.EndReadDeviceStatus(asyncResult);
      }
    }
    
    /// <inheritdoc/>
    public bool IsBusy
    {
      get
      {
        return this.dtmContainer.IsBusy;
      }
    }

    /// <inheritdoc/>
    public bool IsGUIOpened
    {
      get { return this.DtmContainer.HasOpenGui; }
    }

    /// <inheritdoc/>
    public ITypeInfoProvider DTMDeviceTypeInfo
    {
      get { return this.DtmContainer.DtmData.DeviceTypeInfo; }
    }

    /// <inheritdoc/>
    public int DTMProcessID
    {
      // The getter returns the constant -1 for every instance.
      get { return -1; }
    }
    
    /// <inheritdoc/>
    public FunctionInfo DTMFunctions
    {
      get
      {
        return this.DtmContainer.FunctionInfo;
      }
    }
    
    /// <inheritdoc/>
    public string DefaultFunctionId
    {
      get
      {
        // The id is turned into an invariant-culture string, and GetDefaultFunction parses it back
        // with int.TryParse, so an id of 12 becomes "12" and then 12 again. Missing function info
        // or a null id gives null.
        var functions = this.DTMFunctions;
        if (functions == null || (functions.DefaultFunctionId == null))
        {
          return null;
        }
        
        return functions.DefaultFunctionId.Value.ToString(CultureInfo.InvariantCulture);
      }
    }
    
    /// <inheritdoc/>
    public ReportInfo AvailableReports
    {
      get
      {
        return this.DtmContainer.AvailableReports;
      }
    }
    
    /// <inheritdoc/>
    public bool HideIdentificationAreaOnUiFunctions
    {
      get
      {
        // The proxy exposes the inverse of the container's ShowIdentificationArea, so setting true
        // here sets ShowIdentificationArea to false and the other way round.
        return !this.dtmContainer.ShowIdentificationArea;
      }
      
      set
      {
        this.dtmContainer.ShowIdentificationArea = !value;
      }
    }
    
    /// <inheritdoc/>
    public bool IsOnline
    {
      get
      {
        return this.DtmContainer.IsOnline;
      }
    }
    
    /// <inheritdoc/>
    public bool IsScanningForHardware
    {
      get { return this.DtmContainer.IsScanningForHardware; }
    }
    
    /// <inheritdoc/>
    public SupportedTransfer SupportedOnlineTransfer
    {
      get
      {
        return this.DtmContainer.SupportedOnlineTransfer;
      }
    }
    
    /// <inheritdoc/>
    public bool SupportsHardwareScan
    {
      get { return this.DtmContainer.SupportsHardwareScan; }
    }
    
    /// <inheritdoc/>
    public FDTVersion FdtVersion
    {
      get { return this.DTMDeviceTypeInfo.SupportedFDTVersion; }      
    }
    
    /// <inheritdoc/>
    public bool HasCommChannels 
    { 
      get 
      { 
        try 
        {
          // Any() runs on the read-only snapshot built by CommChannelInfos, so an empty channel
          // list gives false; failures are reported under DTMProxy027 like the other channel
          // getters.
          return this.CommChannelInfos.Any();
        }
        catch(Exception ex)
        {
          throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt3Resources.DTMProxy027, ex);
        }
      } 
    }
    
    /// <inheritdoc/>
    public IReadOnlyCollection<CommChannelInfo> CommChannelInfos
    {
      get 
      { 
        try 
        {
          // ToList copies the container's channel infos before wrapping them, so the returned
          // collection does not follow later changes to the container's list.
          return this.DtmContainer.CommChannelInfos.ToList().AsReadOnly(); 
        }
        catch(Exception ex)
        {
          throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt3Resources.DTMProxy027, ex);
        }
      }
    }
    
    /// <inheritdoc/>
    public ICommChannelProxyList CommChannels
    {
      get
      {
        try 
        {
          // Returned as is, not copied; GetCommChannelByChannelId and the address setting code
          // index into this list by channel id.
          return this.DtmContainer.CommChannelProxies;
        }
        catch(Exception ex)
        {
          throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt3Resources.DTMProxy027, ex);
        }
      }
    }
    
    /// <summary>
    /// Gets the blocks.
    /// </summary>
    public bool HasBlocks
    {
      get
      {
        if (this.Blocks == null)
        {
          return false;
        }
        
        return (this.Blocks.Count() > 0);
      }
    }
    
    /// <inheritdoc/>
    public IDTMProxyList Blocks
    {
      get
      {
        // Complex composite resource DTMs start from FDTv1.2 (Spec Rev1.2 S.1b0d7 lines 48054-48112)
        if (this.DTMDeviceTypeInfo.DTMType != DtmCategory.DtmSystem)
        {
          return null;
        }
        
        throw new NotImplementedException();
      }
    }
    
    /// <inheritdoc/>
    public DTMStateEnum DTMState
    {
      get
      {
        // Before Init and after Dispose the container is null, and the state then reads as DtmUsed
        // instead of throwing.
        return this.DtmContainer != null ? this.DtmContainer.DTMState : DTMStateEnum.DtmUsed;
      }
    }
    
    /// <summary>
    /// Gets the DTM - the interface to communicate with the DTM.
    /// </summary>        
    public IDtm3 FDTDTM
    {
      get
      {
        // Null is returned when there is no container, before Init or after Dispose, and also when
        // the container holds no DTM object.
        if ((this.DtmContainer == null) || (this.DtmContainer.Dtm == null))
        {
          return null;
        }

        return this.DtmContainer.Dtm;
      }
    }
    
    /// <inheritdoc/>
    public bool DtmSupportsInstanceData
    {
      get
      {
        // Support is judged only by whether the DTM exposes the matching interface; the data
        // methods below check these properties before calling into it.
        return !(this.DtmContainer.Dtm.InstanceData == null);
      }
    }
    
    /// <inheritdoc/>
    public bool DtmSupportsDeviceData
    {
      get
      {
        return !(this.DtmContainer.Dtm.DeviceData == null);
      }
    }
    
    
    /// <summary>
    /// Init sets the backing field once and Dispose sets it back to null, so members that
    /// dereference it need an initialized proxy that has not been disposed.
    /// </summary>
    private IDtmContainerFdt3 DtmContainer
    {
      get { return this.dtmContainer; }
    }
    
    /// <summary>
    /// True from the return of BeginGetDataInfo until the finally block of its completion callback;
    /// CancelDtmDeviceDataOperation checks it first.
    /// </summary>
    private bool DtmDeviceDataInfoRequested
    {
      get { return this.dtmDeviceDataInfoRequested; }
      set { this.dtmDeviceDataInfoRequested = value; }
    }
    
    /// <summary>
    /// Paired with ReadDeviceDataTimeoutAsyncResult: set after BeginRead returns, cleared together
    /// with it in the read callback's finally block.
    /// </summary>
    private bool DtmDeviceDataRead
    {
      get{ return this.dtmDeviceDataRead; }
      set{ this.dtmDeviceDataRead = value; }
    }
    
    /// <summary>
    /// Paired with WriteDeviceDataTimeoutAsyncResult; both are cleared in
    /// OnTimeoutWriteDtmDeviceDataFinished.
    /// </summary>
    private bool DtmDeviceDataWritten
    {
      get { return this.dtmDeviceDataWritten; }
      set { this.dtmDeviceDataWritten = value; }
    }
    
    /// <summary>
    /// Holds the IAsyncResult of the running device-data read, so that CancelRead can be told which
    /// operation to stop.
    /// </summary>
    private IAsyncResult ReadDeviceDataTimeoutAsyncResult
    {
      get { return this.readDeviceDataAsyncResult; }
      set { this.readDeviceDataAsyncResult = value; }
    }
    
    /// <summary>
    /// Holds the IAsyncResult of the running device-data write for CancelWrite; it is reset to null
    /// when the write callback finishes.
    /// </summary>
    private IAsyncResult WriteDeviceDataTimeoutAsyncResult
    {
      get { return this.writeDeviceDataAsyncResult; }
      set { this.writeDeviceDataAsyncResult = value; }
    }
    
    /// <summary>
    /// Holds the IAsyncResult of the data info request, passed to CancelGetDataInfo when that
    /// request is the one being cancelled.
    /// </summary>
    private IAsyncResult ReadInfoDeviceDataTimeoutAsyncResult
    {
      get { return this.readInfoDeviceDataAsyncResult; }
      set { this.readInfoDeviceDataAsyncResult = value; }
    }
    
    
    /// <summary>
    /// Init the DTM instance.
    /// </summary>
    /// <param name='dtmContainer'>
    /// The IDtmContainerFdt3 instance.
    /// </param>
    /// <param name='dtmList'>
    /// List of available DTMs.
    /// </param>
    /// <param name='dtmTopology'>
    /// The topology of the project.
    /// </param>
    public void Init(IDtmContainerFdt3 dtmContainer, IDtmRuntimeDtmList dtmList, IDtmRuntimeTopology dtmTopology)
    {
      // The container is required, but the DTM list and topology are stored without a check; they
      // are used later by address setting, GoOffline and SetDeviceAddress.
      if (dtmContainer == null)
      {
        throw new ArgumentNullException("dtmContainer");
      }
      
      // A non-null container marks the proxy as initialized, so a second Init throws instead of
      // replacing the container and registering its events a second time.
      if (this.dtmContainer != null)
      {
        throw new InvalidOperationException(Fdt3Resources.CanNotCallInitTwice);
      }
      
      this.dtmContainer = dtmContainer;
      // The reference holder is built from the container's ClientReferences with this proxy and a
      // label; Dispose disposes it, so its lifetime ends with the proxy's.
      this.dtmReferenceHolder = new ReferenceHolder(DtmContainer.ClientReferences, this, "FDT DTM");
      this.dtmID = dtmContainer.DtmId;
      this.dtmList = dtmList;
      this.dtmTopology = dtmTopology;
      // Events are registered last, once every field the handlers may read is set; Dispose
      // unregisters from the same Events object.
      this.RegisterForDtmContainerEvents(DtmContainer.Events);
      
      this.LogDtmEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt3Resources.InitializeDtmProxy);
    }

    /// <inheritdoc/>
    public void Save()
    {
    }
    
    /// <inheritdoc/>
    public void SetChildBusAddresses(FdtList<DeviceAddressInfo> deviceAddressInfo, SetDeviceAddressMethod mode)
    {
      if (deviceAddressInfo == null)
      {
        throw new ArgumentNullException("deviceAddressInfo");
      }
      
      // Null entries inside the list are skipped later, but an empty list is an error; it is
      // thrown before the try, so it is not wrapped under DTMProxy013.
      if (deviceAddressInfo.Count == 0)
      {
        // No topology nodes were given, so maybe the proper topology nodes have been not yet resolved
        throw new DTMAddressSettingException(this, this.DTMID, DtmRuntimeFdt3Resources.DTMProxy012, null);
      }
      
      try
      {
        // Groups the addresses by the channel of this DTM that hosts each device, so each channel
        // gets one sub-topology call. For example, three addresses whose nodes report channels A,
        // A and B give A with two entries and B with one, and two calls are made.
        var devicesPerChannel = new Dictionary<string, FdtList<DeviceAddressInfo>>();
        
        // Determine the communication channel IDs of the editable nodes
        foreach (var deviceAddress in deviceAddressInfo)
        {
          if (deviceAddress == null)
          {
            continue;
          }
          
          // The topology node is looked up by the address's DtmSystemTag converted with
          // GuidToString, and the node is asked for its channel id relative to this DTM's id.
          var hostChannelId = this.dtmTopology.AllNodes[deviceAddress.DtmSystemTag.GuidToString()].GetCommChannelID(this.DTMID);
          
          FdtList<DeviceAddressInfo> busTypeIdentifierDeviceAddresses;
          
          if (!devicesPerChannel.ContainsKey(hostChannelId))
          {
            busTypeIdentifierDeviceAddresses = new FdtList<DeviceAddressInfo>();
            devicesPerChannel.Add(hostChannelId, busTypeIdentifierDeviceAddresses);
          }
          else
          {
            busTypeIdentifierDeviceAddresses = devicesPerChannel[hostChannelId];
          }
          
          busTypeIdentifierDeviceAddresses.Add(deviceAddress);                    
        }
        
        foreach (var channelId in devicesPerChannel.Keys)
        {
          var devicesOfChannel = devicesPerChannel[channelId];
          // The cast needs every addressed channel in CommChannels to be an IFdt3CommChannelProxy;
          // the caller's mode is used for every channel.
          var channel = (IFdt3CommChannelProxy)this.CommChannels[channelId];
          
          this.SetChildBusAddressesOfChannel(channel, mode, devicesOfChannel);
        }
        
        // Save runs only after all channels succeeded, because any failure in
        // SetChildBusAddressesOfChannel throws out of the loop first.
        this.Save();
      }
      catch(Exception ex)
      {
        // Every exception from the grouping and setting, including a DTMAddressSettingException
        // listing rejected addresses, goes through GetCausalException with DTMProxy013.
        throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt3Resources.DTMProxy013, ex);
      }
    }
    
    /// <inheritdoc/>
    public bool ExecuteDefaultFunction()
    {
      // GetDefaultFunction returns null when there is no function info, no default id, an id that
      // is not an int, or no executable function with that id, and each of those ends as false.
      var defaultFunction = this.GetDefaultFunction();
      if (defaultFunction == null)
      {
        return false;
      }
      
      // A UI function is opened without a modal flag; a command function runs with its mandatory
      // arguments filled with default values.
      var uiFunction = defaultFunction as UiFunction;
      if (uiFunction != null)
      {
        this.DtmContainer.ExecuteUiFunction(uiFunction);
        return true;
      }
      
      var commandFunction = defaultFunction as CommandFunction;
      if (commandFunction != null)
      {
        this.ExecuteCommandFunction(commandFunction, CreateDefaultInputArguments(commandFunction));
        return true;
      }
      
      // A default function that is neither a UI function nor a command function is not executed,
      // and false is reported.
      return false;
    }
    
    /// <inheritdoc/>
    public bool OpenGUI(bool modal)
    {
      // Only a default function that is a UI function opens here; a command or other default
      // function gives false without being executed.
      var uiFunction = this.GetDefaultFunction() as UiFunction;
      if (uiFunction == null)
      {
        return false;
      }
      
      this.DtmContainer.ExecuteUiFunction(uiFunction, modal);
      
      return true;
    }
    
    /// <inheritdoc/>
    public bool OpenGUI(ApplicationId applicationId)
    {
      // Only the top-level function items are searched; see GetUiFunction.
      var uiFunction = GetUiFunction(applicationId);
      if (uiFunction == null)
      {
        return false;
      }
      
      this.DtmContainer.ExecuteUiFunction(uiFunction);
      
      return true;
    }
    
    /// <inheritdoc/>
    public bool OpenGUI(ApplicationId applicationId, bool modal)
    {
      var uiFunction = this.GetUiFunction(applicationId);
      if (uiFunction == null)
      {
        return false;
      }
      
      this.DtmContainer.ExecuteUiFunction(uiFunction, modal);
      
      return true;
    }
    
    /// <inheritdoc/>
    public void CloseAllGUIs()
    {
      this.DtmContainer.CloseAllGuis(true, false);
    }
    
    /// <inheritdoc/>
    public Guid ExecuteFunction(FunctionItem functionItem)
    {
      if (functionItem == null)
      {
        throw new ArgumentNullException("functionItem");
      }
      
      // Only UI functions produce an id; command and document functions return Guid.Empty, and an
      // item of any other type is not executed at all and also gives Guid.Empty.
      var result = Guid.Empty;
      
      if (functionItem is CommandFunction)
      {
        var commandFunction = (CommandFunction)functionItem;
        var inputArguments = CreateDefaultInputArguments(commandFunction);
        
        this.ExecuteCommandFunction(commandFunction, inputArguments);
      }
      else if (functionItem is DocumentFunction)
      {
        try
        {
          var documentFunction = (DocumentFunction)functionItem;
        
          ExecuteDocumentFunction(documentFunction);
        }
        catch(Exception ex)
        {
          // Any failure of a document function, whatever its cause, is reported as a DTMException
          // with a fixed message about the program not being installed, keeping the original as
          // inner exception.
          throw new DTMException(this, this.DtmContainer.DtmId, "Unable to start the program provided by the DTM. Please check whether the program is installed on your computer.", ex);
        }
      }
      else if (functionItem is UiFunction)
      {
        var internalUiFunction = (UiFunction)functionItem;
        result = this.DtmContainer.ExecuteUiFunction(internalUiFunction);
      }
      
      return result;
    }
    
    /// <inheritdoc/>
    public void ExecuteCommandFunction(ExecutableFunction commandFunction, FdtList<FunctionArgument> arguments)
    {
      if (commandFunction == null)
      {
        throw new ArgumentNullException("commandFunction");
      }
      
      // Only CommandFunction is accepted even though the parameter is typed as ExecutableFunction;
      // a UI or document function gives ArgumentException.
      if (commandFunction is CommandFunction)
      {
        var internalCommandFunction = (CommandFunction)commandFunction;
        
        // Validation runs before the container call, so a call missing a mandatory argument never
        // reaches the DTM.
        ValidateFunctionInputArguments(internalCommandFunction.InputArguments, arguments);
        
        this.DtmContainer.ExecuteCommandFunction(internalCommandFunction, arguments);
      }
      else
      {
        throw new ArgumentException(DtmRuntimeFdt3Resources.ArgumentExceptionInvalidCommandFunction, "commandFunction");
      }
    }
    
    /// <inheritdoc/>
    public string GetReport(int reportId, Uri reportType)
    {
      if (reportType == null)
      {
        throw new ArgumentNullException("reportType");
      }
      
      return this.DtmContainer.GetReport(reportId, reportType);
    }
    
    /// <inheritdoc/>
    public void GoOnline(ConnectMode mode)
    {
      // The GoOnline overloads chain into the four-argument one, with
      // DeviceTypeCheckMode.RuntimeCheck and an empty firmware id as defaults.
      this.GoOnline(mode, string.Empty);
    }
    
    /// <inheritdoc/>
    public void GoOnline(ConnectMode mode, string firmwareId)
    {
      this.GoOnline(mode, DeviceTypeCheckMode.RuntimeCheck, firmwareId);
    }
    
    /// <inheritdoc/> 
    public void GoOffline(bool goOfflineChildTopologys)
    {
      try
      {
        // Going offline is done by the topology, given this DTM's id and the flag for its child
        // topologies. A DTMException is logged and rethrown unchanged; any other exception is
        // wrapped under DTMProxy030.
        this.dtmTopology.SetDtmOffline(this.DTMID, goOfflineChildTopologys);
      }
      catch(DTMException)
      {
        this.LogDtmEvent(LogEventTypeEnum.Warning, DtmRuntimeFdt3Resources.DTMProxy030);
        throw;
      }
      catch(Exception ex)
      {
        throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt3Resources.DTMProxy030, ex);
      }
    }
    
    /// <inheritdoc/>
    public void UploadParameters()
    {
      this.DtmContainer.UploadParameters();
    }
    
    /// <inheritdoc/>
    public void DownloadParameters()
    {
      this.DtmContainer.DownloadParameters();
    }
    
    /// <inheritdoc/>
    public bool CancelOperation()
    {
      return this.DtmContainer.CancelOperation();
    }
    
    /// <inheritdoc/>
    public void ScanHardware(DTMScanResultHandler handler)
    {
      if (handler == null)
      {
        throw new ArgumentNullException("handler", DtmRuntimeFdt3Resources.DTMProxy070);
      }
      
      this.dtmContainer.ScanHardware(handler);
    }
    
    /// <inheritdoc/>
    public bool CancelScanHardware()
    {
      return this.dtmContainer.CancelScanHardware();
    }
    
    /// <inheritdoc/>
    public void SetChildBusAddresses(string[] systemTags)
    {
      if (systemTags == null)
      {
        throw new ArgumentNullException("systemTags");
      }

      try
      {
        // The mode is chosen once for all channels: with a frame GUI the addresses are set with
        // the User method, without one with Default.
        var frameHasGui = this.dtmList.FrameHasGui;
        var thisNode = this.dtmTopology.AllNodes[this.DTMID];

        // For each channel that may have addressable children
        // prepare address information for all addressable children
        var devicesPerChannel = new Dictionary<string, List<ITopologyNode>>();
        
        // First prepare device addresses for each channel
        foreach (var childSystemTag in systemTags)
        {
          // Each child is looked up by its system tag and grouped under the channel of this DTM
          // that hosts it, as in the FdtList overload.
          var childNode = this.dtmTopology.AllNodes[childSystemTag];
          var hostChannelId = childNode.GetCommChannelID(this.DTMID);
          
          if (!devicesPerChannel.ContainsKey(hostChannelId))
          {
            devicesPerChannel.Add(hostChannelId, new List<ITopologyNode>());
          }
          
          devicesPerChannel[hostChannelId].Add(childNode);
        }

        // Second set device addresses for all channels of type "Fieldbus modulation channel" 
        // when the channel has actually child addresses to be set
        foreach (IFdt3CommChannelProxy channel in this.CommChannels)
        {
          // The loop runs over this DTM's channels rather than over the grouped ids, so a group
          // whose channel id is not in CommChannels is never sent, and channels without children
          // are skipped at the count check.
          var address = new FdtList<DeviceAddressInfo>();
          
          if (devicesPerChannel.ContainsKey(channel.ChannelID))
          {
            foreach (var childNode in devicesPerChannel[channel.ChannelID])
            {
              // Each entry carries only the child's system tag, given through the
              // DeviceAddressInfo constructor.
              address.Add(new DeviceAddressInfo(childNode.SystemTag));
            }
          }

          if (address.Count == 0)
          {
            continue;
          }

          var setDeviceAddressMethod = frameHasGui ? SetDeviceAddressMethod.User : SetDeviceAddressMethod.Default;          
          this.SetChildBusAddressesOfChannel(channel, setDeviceAddressMethod, address.GetValidList());
        }
      }
      catch(Exception ex)
      {
        throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt3Resources.DTMProxy013, ex);
      }
    }
    
    /// <inheritdoc/>
    public ICommChannelProxy GetCommChannelByChannelId(string commChannelId)
    {
      // The cast throws InvalidCastException if the channel is not a CommChannelProxyFdt3. A clone
      // is handed out, and callers such as SetDeviceAddress dispose it with a using block.
      var commChannelProxy = (CommChannelProxyFdt3)this.CommChannels[commChannelId];

      return commChannelProxy.Clone();
    }
    
    /// <inheritdoc/>
    public ICustomBusAddress GetCustomBusAddress(Guid dtmSystemTag)
    {
      // The system tag is passed to GetAddressInfo and only the first device address of the
      // returned info is used; missing info or an empty address list gives ArgumentException
      // naming dtmSystemTag.
      var addressInfo = this.GetAddressInfo(dtmSystemTag);
      
      if (addressInfo == null)
      {
        throw new ArgumentException(String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ArgumentExceptionDtmSystemTagNotFoundFormat, dtmSystemTag), "dtmSystemTag");
      }
      
      var deviceAddress = addressInfo.DeviceAddresses.FirstOrDefault();
      if (deviceAddress == null)
      {
        throw new ArgumentException(String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ArgumentExceptionNoDeviceAddressFoundFormat, dtmSystemTag), "dtmSystemTag");
      }

      // The bus address is built by an ICustomBusAddressProviderFdt3 resolved from the IoC
      // container on each call.
      var customBusAddressProvider = this.IocContainer.Resolve<ICustomBusAddressProviderFdt3>(true);
      return customBusAddressProvider.GetBusAddressForFdt3(dtmSystemTag, deviceAddress);
    }
    
    /// <inheritdoc/>
    public IReadOnlyCollection<BusProtocol> GetActiveProtocols()
    {
      return this.DtmContainer.ActiveProtocols;      
    }

    /// <summary>
    /// Releases resources used by this object.
    /// </summary>
    public void Dispose()
    {                   
      // The lock covers only the check and the flag, so of two concurrent calls only one gets past
      // it, and the cleanup below runs outside the lock. A proxy that was never initialized also
      // returns here.
      lock(this.padlock)
      {
        // Ignore calls to Dispose() when the object has already been disposed.
        if ((this.DtmContainer == null) || (this.proxyDisposed))
        {
          return;
        }
        
        this.proxyDisposed = true;
      }
      
      // Logging goes through the container, so it has to happen before the container is dropped
      // below.
      this.LogDtmEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt3Resources.DisposingDtmProxy);
      
      this.UnregisterFromDtmContainerEvents(this.DtmContainer.Events);
      
      this.dtmReferenceHolder.Dispose();
      
      // With the container cleared, DTMState reports DtmUsed and FDTDTM returns null from now on.
      this.dtmContainer = null;
      
      this.OnDisposed();        
    }
    
    /// <inheritdoc/>
    public void SetDeviceAddress(Guid busTypeIdentifier, DeviceAddress deviceAddress)
    {
      if (deviceAddress == null)
      {
        throw new ArgumentNullException("deviceAddress");
      }
      
      try
      {
        // Find DTM ID of the parent using the directly known communication channel ID.
        string mountedDtmId = null;
        // The topology returns the id of the parent DTM's channel that this DTM is mounted on and
        // writes the parent DTM's id into mountedDtmId.
        var channelId = this.dtmTopology.GetParentCommChannelId(this.DTMID, ref mountedDtmId);
        
        // The parent DTM is opened from the DTM list just for this call and disposed, together
        // with its channel clone, when the using blocks end.
        using(var parentDtm = this.dtmList[mountedDtmId].OpenDTM())
        {
          using (var parentChannel = (IFdt3CommChannelProxy)parentDtm.GetCommChannelByChannelId(channelId))
          {
            // A single entry describes this DTM: its own system tag, the requested address, and
            // busTypeIdentifier as the protocol id.
            var addressInfo = new FdtList<DeviceAddressInfo>(
              new DeviceAddressInfo
              {
                DtmSystemTag = this.DtmContainer.SystemTag,
                Address = deviceAddress,
                ProtocolId = busTypeIdentifier
              });
            
            // Set is always the mode here, unlike SetChildBusAddresses, which uses User, Default
            // or the caller's mode.
            this.SetChildBusAddressesOfChannel(parentChannel, SetDeviceAddressMethod.Set, addressInfo.GetValidList());
            
            this.Save();
          }
        }
      }
      catch(Exception ex)
      {
        throw RuntimeFrameException.GetCausalException(this,DtmRuntimeFdt3Resources.DTMProxy013, ex);
      }
    }
    
    /// <inheritdoc/>
    public AddressInfo GetAddressInfo(Guid busTypeIdentifier)
    {
      return this.DtmContainer.GetAddressInfo(busTypeIdentifier);
    }
    
    /// <inheritdoc/>
    public ProcessDataInfo GetProcessDataInfo(Guid busTypeIdentifier)
    {
      return this.DtmContainer.GetProcessDataInfo(busTypeIdentifier);
    }
    
    /// <inheritdoc/>
    public DataInfo GetDtmInstanceDataList()
    {
      // Unlike the read and write methods, missing instance data support does not throw here; two
      // information messages are logged and an empty DataInfo is returned.
      if (!this.DtmSupportsInstanceData)
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported);
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DTMProxy078);
        return new DataInfo();
      }
      
      var instanceData = this.DtmContainer.Dtm.InstanceData;            
      this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DTMProxy079);
      // The Begin call gets no callbacks and End follows at once, so the data info is fetched
      // synchronously.
      var beginGetDataInfoResult = instanceData.BeginGetDataInfo(null, null, null);
      
      return instanceData.EndGetDataInfo(beginGetDataInfoResult);
    }
    
    /// <inheritdoc/>
    public FdtList<ResponseInfo> ReadDtmInstanceData(FdtList<ReadRequest> requests, ProgressCallback<FdtList<ResponseInfo>> progressCallback)
    {
      if (!this.DtmSupportsInstanceData)
      {
        var message = DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported;
        throw new DTMFunctionNotSupportedException(this, this.DTMID, message);
      }
      
      var instanceDataInterface = this.DtmContainer.Dtm.InstanceData;
      this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IInstanceDataBeginReadCall);
      // BeginRead is outside the try, so only exceptions raised by EndRead are translated below.
      var beginReadResult = instanceDataInterface.BeginRead(requests, progressCallback, null, null);

      try
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IInstanceDataEndReadCall);
        return instanceDataInterface.EndRead(beginReadResult);
      }
      catch(FdtInvalidDataObjectException invalidDataException)
      {
        // An FdtInvalidDataObjectException from EndRead is rethrown as ArgumentException naming
        // requests; any other exception passes through unchanged.
        var exceptionMessage = DtmRuntimeFdt3Resources.ArgumentExceptionForIDeviceDataEndReadDueToFdtInvalidDataObjectException;
        
        throw new ArgumentException(exceptionMessage, "requests", invalidDataException);
      }
    }
    
    /// <inheritdoc/>
    public FdtList<ResponseInfo> WriteDtmInstanceData(FdtList<WriteRequest> requests, ProgressCallback<FdtList<ResponseInfo>> progressCallback)
    {
      if (!this.DtmSupportsInstanceData)
      {
        var message = DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionIInstanceDataNotSupported;
        throw new DTMFunctionNotSupportedException(this, this.DTMID, message);
      }
      
      var instanceDataInterface = this.DtmContainer.Dtm.InstanceData;
      this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IInstanceDataBeginWriteCall);
      var beginWriteResult = instanceDataInterface.BeginWrite(requests, progressCallback, null, null);
      
      try
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IInstanceDataEndWriteCall);
        
        return instanceDataInterface.EndWrite(beginWriteResult);
      }
      catch (FdtInvalidValueException invalidValueException)
      {
        // Invalid values and invalid data objects are both mapped to ArgumentException on
        // requests, each with its own message; any other exception propagates as thrown.
        var exceptionMessage = DtmRuntimeFdt3Resources.ArgumentExceptionForIDeviceDataEndWriteDueToFdtInvalidValueException;
        throw new ArgumentException(exceptionMessage, "requests", invalidValueException);
      }
      catch(FdtInvalidDataObjectException invalidDataException)
      {
        var exceptionMessage = DtmRuntimeFdt3Resources.ArgumentExceptionForIDeviceDataEndWriteDueToFdtInvalidDataObjectException;
        throw new ArgumentException(exceptionMessage, "requests", invalidDataException);
      }
    }
    
    /// <inheritdoc/>
    public void ReadDtmDeviceDataList(ProgressCallback progress, ReadDtmDeviceDataListFdt3FinishedHandler finished)
    {
      // Missing device data support throws DTMFunctionNotSupportedException here; unlike the
      // instance data list, no empty result is returned.
      if (!this.DtmSupportsDeviceData)
      {
        var message = DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;
        throw new DTMFunctionNotSupportedException(this, this.DTMID, message);
      }
      
      var internalDeviceData = this.DtmContainer.Dtm.DeviceData;
      
      this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataBeginReadCall);
      
      // BeginGetDataInfo(progressCallback, callback, asyncState)
      this.ReadInfoDeviceDataTimeoutAsyncResult = internalDeviceData.BeginGetDataInfo(progress, (result) =>
      {
        // The finished handler travels as the async state of the Begin call and is read back here;
        // without a handler the callback returns at once.
        var finishedAction = result.AsyncState as ReadDtmDeviceDataListFdt3FinishedHandler;
        
        if (finishedAction == null)
        {
          return;
        }
        
        try
        {
          this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataEndReadCall);
          // Success wraps the DataInfo, a cancelled request becomes an empty AsyncOperationResult,
          // and any other FdtException a result carrying it, so FDT failures reach the handler as
          // a result; exceptions of other types are not caught in this callback.
          var info = new AsyncOperationResult<DataInfo>(this.DtmContainer.Dtm.DeviceData.EndGetDataInfo(result));
          
          finishedAction(this.DTMID, info);
        }
        catch(FdtOperationCancelledException)
        {
          this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataEndGetDataInfoIsCanceled);
          
          var info = new AsyncOperationResult<DataInfo>();
          
          finishedAction(this.DTMID, info);
        }
        catch(FdtException e)
        {
          var info = new AsyncOperationResult<DataInfo>(e);
          
          finishedAction(this.DTMID, info);
        }
        finally
        {
          // The pending flag is cleared whatever the outcome, after the handler has run inside the
          // try or catch.
          this.DtmDeviceDataInfoRequested = false;
        }
      }, finished);
      
      // The flag is set only once BeginGetDataInfo has returned, marking the request as pending
      // for CancelDtmDeviceDataOperation.
      this.DtmDeviceDataInfoRequested = true;
    }
    
    /// <inheritdoc/>
    public void ReadDtmDeviceData(FdtList<Fdt.Dtm.DataAccess.ReadRequest> requests, ProgressCallback<FdtList<ResponseInfo>> progress, ReadDtmDeviceDataFdt3FinishedHandler finished)
    {
      if (!this.DtmSupportsDeviceData)
      {
        var message = DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;
        throw new DTMFunctionNotSupportedException(this, this.DTMID, message);
      }
      
      var internalDeviceData = this.DtmContainer.Dtm.DeviceData;
      
      this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataBeginReadCall);
      
      // BeginRead(requests, progressCallback, callback, asyncState)
      this.ReadDeviceDataTimeoutAsyncResult = internalDeviceData.BeginRead(requests, progress, (result) =>
      {
        // The result is built inside the try, and the handler is called afterwards, outside it.
        AsyncOperationResult<FdtList<ResponseInfo>> operationResult;
        
        try
        {
          this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataEndReadCall);
          
          operationResult = new AsyncOperationResult<FdtList<ResponseInfo>>(
            this.DtmContainer.Dtm.DeviceData.EndRead(result)
            );
        }
        catch(FdtOperationCancelledException)
        {
          this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataEndReadIsCanceled);

          operationResult = new AsyncOperationResult<FdtList<ResponseInfo>>();
        }
        catch(FdtException ex)
        {
          operationResult = new AsyncOperationResult<FdtList<ResponseInfo>>(ex);
        }
        catch(Exception ex)
        {
          // Exceptions that are not FdtException are wrapped in a RuntimeFrameException with
          // DTMException03, so the handler still receives a result.
          operationResult = new AsyncOperationResult<FdtList<ResponseInfo>>(
            new RuntimeFrameException(this,DtmRuntimeFdt3Resources.DTMException03, ex));
        }
        finally
        {
          // State is cleared before the handler runs, so the handler already sees no read pending.
          this.ReadDeviceDataTimeoutAsyncResult = null;
          this.DtmDeviceDataRead = false;
        }
        
        var finishedAction = result.AsyncState as ReadDtmDeviceDataFdt3FinishedHandler;
        
        if (finishedAction != null)
        {
          // Exceptions thrown by the handler are not caught here and leave the callback.
          finishedAction(this.DTMID, operationResult);
        }
      }, finished);
      
      // As with the data info request, the read counts as pending only after BeginRead has
      // returned.
      this.DtmDeviceDataRead = true;
    }
    
    /// <inheritdoc/>
    public void WriteDtmDeviceData(FdtList<WriteRequest> requests, ProgressCallback<FdtList<ResponseInfo>> progress, WriteDtmDeviceDataFdt3FinishedHandler finished)
    {
      if (!this.DtmSupportsDeviceData)
      {
        var message = DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;
        throw new DTMFunctionNotSupportedException(this, this.DTMID, message);
      }
      
      var internalDeviceData = this.DtmContainer.Dtm.DeviceData;
      
      this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataBeginWriteCall);
      
      // BeginWrite(requests, progressCallback, callback, asyncState)
      this.WriteDeviceDataTimeoutAsyncResult = internalDeviceData.BeginWrite(requests, progress, OnTimeoutWriteDtmDeviceDataFinished, finished);
      // The write completes in OnTimeoutWriteDtmDeviceDataFinished, which gets the finished
      // handler as its async state.
      this.DtmDeviceDataWritten = true;
    }
    
    /// <inheritdoc/>
    public void CancelDtmDeviceDataOperation()
    {
      if (!this.DtmSupportsDeviceData)
      {
        var message = DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionIDeviceDataNotSupported;
        throw new DTMFunctionNotSupportedException(this, this.DTMID, message);
      }
      
      var deviceData = this.DtmContainer.Dtm.DeviceData;
      
      // Only one operation is cancelled per call, checked in the order data info, read, write;
      // with a read and a write both pending, only the read is cancelled. With nothing pending,
      // InvalidOperationException is thrown.
      if (this.DtmDeviceDataInfoRequested)
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataCancelGetDataInfoCall);
        deviceData.CancelGetDataInfo(this.ReadInfoDeviceDataTimeoutAsyncResult);
      }
      else if (this.DtmDeviceDataRead)
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataCancelReadCall);
        deviceData.CancelRead(this.ReadDeviceDataTimeoutAsyncResult);
      }
      else if (this.DtmDeviceDataWritten)
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataCancelWriteCall);
        deviceData.CancelWrite(this.WriteDeviceDataTimeoutAsyncResult);
      }
      else
      {
        var exceptionMessage = DtmRuntimeFdt3Resources.InvalidOperationExceptionNoReadingNorWritingDeviceDataOperationRunning;
        throw new InvalidOperationException(exceptionMessage);
      }
    }
    

    /// <inheritdoc/>
    public void GoOnline(ConnectMode mode, DeviceTypeCheckMode deviceTypeCheckMode)
    {
      this.GoOnline(mode, deviceTypeCheckMode, string.Empty);
    }
    
    /// <inheritdoc/>
    public void GoOnline(ConnectMode mode, DeviceTypeCheckMode deviceTypeCheckMode, string firmwareId)
    {
      try
      {
        // A DTMException is logged and rethrown unchanged; any other exception is wrapped by
        // GetCausalException under DTMProxy029.
        this.DtmContainer.GoOnline(mode, deviceTypeCheckMode, firmwareId);
      }
      catch(DTMException)
      {
        this.LogDtmEvent(LogEventTypeEnum.Warning, DtmRuntimeFdt3Resources.DTMProxy029);
        throw;
      }
      catch(Exception ex)
      {
        throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt3Resources.DTMProxy029, ex);
      }
    }
    
    /// <summary>
    /// Builds a LogEvent stamped with the module name, this DTM's tag and id, and hands it to the
    /// EventLoggingAspect; with no aspect the event is dropped. Reading TAG and DTMID needs an
    /// initialized proxy.
    /// </summary>
    protected void LogEvent(LogEventTypeEnum logType, string logMessage, params object[] parameters)
    {
      if (this.EventLoggingAspect == null)
      {
        return;
      }

      var logEvent = new LogEvent
      {
        Type = logType,
        Source = InternalModuleInfo.ModuleName,
        DtmSystemGuiLabel = this.TAG,
        DtmId = this.DTMID,
        Message = logMessage,
        Data = parameters
      };
      
      this.EventLoggingAspect.LogEvent(logEvent);
    }
    
    /// <summary>
    /// Collects one argument per mandatory input, each set to its declared default value; optional
    /// inputs are left out, and a function without input descriptions starts from an empty list
    /// before GetValidList is applied.
    /// </summary>
    private static FdtList<FunctionArgument> CreateDefaultInputArguments(CommandFunction commandFunction)
    {
      var arguments = new FdtList<FunctionArgument>();
      
      if (commandFunction.InputArguments != null)
      {
        foreach (var argument in commandFunction.InputArguments)
        {
          if (argument.IsOptional)
          {
            continue;
          }

          arguments.Add(new FunctionArgument(argument.Id, argument.DefaultValue));
        }
      }
      
      return arguments.GetValidList<FunctionArgument>();
    }
    
    /// <summary>
    /// Throws when any non-optional argument id has no provided argument with the same id. With
    /// mandatory ids 1 and 3 and provided ids 1 and 2, id 3 is missing and
    /// InvalidOperationException is thrown; extra provided ids are not checked. Null descriptions
    /// or no mandatory ids skip the check, even for a null provided list.
    /// </summary>
    private static void ValidateFunctionInputArguments(FdtList<FunctionArgumentDescription> functionArguments, FdtList<FunctionArgument> providedArguments)
    {
      if (functionArguments == null)
      {
        return;
      }
      
      var mandatoryArgumentIds = functionArguments.Where(f => !f.IsOptional).Select(f => f.Id).ToList();
      if (mandatoryArgumentIds.Count == 0)
      {
        return;        // Do not perform any validation
      }
      
      if (providedArguments == null)
      {
        // No input arguments passed to this function, but mandatory input arguments were needed. Throw exception now
        throw new InvalidOperationException(DtmRuntimeFdt3Resources.InvalidOperationExceptionLostMandatoryFunctionArguments);
      }
      
      // Validate, if all mandatory arguments are handed over. We missed any before. throw an exception now
      var anyMandatoryArgumentMissed = mandatoryArgumentIds.Any(i => !providedArguments.Exists(fa => fa.Id == i));
      if (anyMandatoryArgumentMissed)
      {
        // One or more mandatory arguments have not been provided
        throw new InvalidOperationException(DtmRuntimeFdt3Resources.InvalidOperationExceptionLostMandatoryFunctionArguments);
      }
    }
    
    /// <summary>
    /// Sets the addresses of child devices on one channel through its sub-topology and waits for
    /// the DTM's answer before returning. Returned entries that report an error become
    /// AddressSettingErrorInfo items in one DTMAddressSettingException, while Changed and Unchanged
    /// are only logged.
    /// </summary>
    private void SetChildBusAddressesOfChannel(IFdt3CommChannelProxy parentChannel, SetDeviceAddressMethod mode, FdtList<DeviceAddressInfo> deviceAddresses)
    {
      // Some channels may be not FDT3 compatible (like standard communication channel), 
      // so FDT3 DTM runtime won't have the ability to set them the bus address, because these channels don't support 
      // sub-topologies, they have no children, so don't have any children bus addresses to be set
      var subTopology = parentChannel.FDTChannel.SubTopology;
      // This check is outside the try, so the not-supported exception is not turned into a
      // DTMAddressSettingException by this method.
      if (subTopology == null)
      {
        throw new DTMFunctionNotSupportedException(this, DTMID, DtmRuntimeFdt3Resources.FdtDeviceTypeNotSupportedExceptionCommunicationChannelDoesNotSupportSubTopologyInterface);
      }
      
      try
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DTMProxy076);
        
        using (var timeoutCancellingWaitEvent = new DynamicWaitEvent(true, false))
        {
          // The completion callback finds the wait event through the async state and sets it,
          // which ends the wait below.
          var asyncResult = subTopology.BeginSetChildrenAddresses(deviceAddresses, mode, null, (iAsyncResult) => ((DynamicWaitEvent)iAsyncResult.AsyncState).Set(), timeoutCancellingWaitEvent);
    
          // The wait is given -1 as timeout and is ended by the callback setting the event;
          // EndSetChildrenAddresses is called after it.
          timeoutCancellingWaitEvent.Wait(-1);
          
          var outMismatchingAddresses = subTopology.EndSetChildrenAddresses(asyncResult);
          
          // A null or empty list of mismatching addresses means every address was accepted, and
          // only a success message is logged.
          if (outMismatchingAddresses == null || outMismatchingAddresses.Count == 0)
          {
            var msgOk = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.InformationDtmSetAddressSucceesfullForAllDTMs);
            
            this.LogDtmEvent(LogEventTypeEnum.Success, msgOk);
            return;
          }
          
          // For example, three returned entries with Changed, ResetRequired and CannotChanged give
          // two error infos, so the exception lists two addresses while the Changed one is only
          // logged.
          var errorInfos = new List<DTMAddressSettingException.AddressSettingErrorInfo>();
          
          foreach (var address in outMismatchingAddresses)
          {
            var errorInfo = this.OnDeviceAddressSettingResult(address);
            if (errorInfo != null)
            {
              errorInfos.Add(errorInfo);
            }
          }
          
          if (errorInfos.Count > 0)
          {
            throw new DTMAddressSettingException(this, this.DTMID, DtmRuntimeFdt3Resources.DTMProxy077, errorInfos.ToArray());
          }
        }
      }
      catch(DTMAddressSettingException)
      {
        // Address errors pass through unchanged; anything else, including a NotSupportedException
        // for an unknown result value, is wrapped as DTMAddressSettingException with DTMProxy013
        // and no error infos.
        throw;
      }
      catch(Exception ex)
      {
        throw new DTMAddressSettingException(this, this.DTMID, DtmRuntimeFdt3Resources.DTMProxy013, null, ex);
      }
    }

    /// <summary>
    /// Logs the result for one returned address and returns error info only for
    /// CorruptOrNotAvailable, ResetRequired and CannotChanged; Changed and Unchanged log as
    /// information and return null. An unlisted result value throws NotSupportedException.
    /// </summary>
    private DTMAddressSettingException.AddressSettingErrorInfo OnDeviceAddressSettingResult(DeviceAddressInfo deviceAddressInfo)
    {
      // All recognized errors like CANNOT_CHANGED or RESET_REQUIRED need to be handled
      const string GuidFormat = "N";
      
      const bool ExceptionErrorCode = true;
      const bool NoExceptionErrorCode = false;
      
      // The tag is the system tag GUID in "N" format, 32 hex digits without hyphens, used both in
      // the log message and in the error info.
      var tag = deviceAddressInfo.DtmSystemTag.ToString(GuidFormat);

      bool isError;
      String logMessage;
      switch (deviceAddressInfo.SettingResultInformation)
      {
        case DeviceAddressSettingResult.CorruptOrNotAvailable:
          isError = ExceptionErrorCode;
          logMessage = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmFunctionSetDeviceAddressesResultCorruptOrNotAvailableFormat, tag);
          break;
        case DeviceAddressSettingResult.ResetRequired:
          isError = ExceptionErrorCode;
          logMessage = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmFunctionSetDeviceAddressesResultResetRequiredFormat, tag);
          break;
        case DeviceAddressSettingResult.CannotChanged:
          isError = ExceptionErrorCode;
          logMessage = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmFunctionSetDeviceAddressesResultCannotChangedFormat, tag);
          break;
        case DeviceAddressSettingResult.Changed:
          isError = NoExceptionErrorCode;
          logMessage = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmFunctionSetDeviceAddressesResultChangedFormat, tag);
          break;
        case DeviceAddressSettingResult.Unchanged:
          isError = NoExceptionErrorCode;
          logMessage = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmFunctionSetDeviceAddressesResultUnchangedFormat, tag);
          break;
        default:
          throw new NotSupportedException("Type: " + deviceAddressInfo.SettingResultInformation.GetType().FullName);
      }
      
      this.LogDtmEvent(isError ? LogEventTypeEnum.Error : LogEventTypeEnum.Information, logMessage);
      
      // Error info carries the result's enum name, the DTM's error description and the tag.
      return !isError ? null : new DTMAddressSettingException.AddressSettingErrorInfo(deviceAddressInfo.SettingResultInformation.ToString(), 
                                                                                      deviceAddressInfo.ErrorDescription, 
                                                                                      tag);
    }
    
    /// <summary>
    /// Goes online only when not already online, using ConnectMode.Basic with the runtime device
    /// type check and an empty firmware id.
    /// </summary>
    private void ConnectIfNotOnline()
    {
      if (!IsOnline)
      {
        GoOnline(ConnectMode.Basic);
      }
    }
    
    private void ExecuteDocumentFunction(DocumentFunction documentFunction)
    {
      this.DtmContainer.ExecuteDocumentFunction(documentFunction);
    }
    
    /// <summary>
    /// The default id is read as a string and parsed back, so "12" becomes 12, and is then searched
    /// through the whole function tree, groups included.
    /// </summary>
    private ExecutableFunction GetDefaultFunction()
    {
      var functions = this.DTMFunctions;
      if (functions == null)
      {
        return null;
      }
      
      var defaultFunctionIdString = this.DefaultFunctionId;
      
      if (string.IsNullOrEmpty(defaultFunctionIdString))
      {
        return null;
      }
      
      var defaultFunctionId = 0;
      if (!int.TryParse(defaultFunctionIdString, out defaultFunctionId))
      {
        return null;
      }
      
      return GetFunction(defaultFunctionId, functions.FunctionItems);
    }
    
    /// <summary>
    /// Depth-first search in item order: an executable function matches on FunctionId, a group is
    /// searched recursively, and the first match wins. Items of other types are ignored, and no
    /// match returns null.
    /// </summary>
    private ExecutableFunction GetFunction(int functionId, IEnumerable<FunctionItem> functionItems)
    {
      foreach (var functionItem in functionItems)
      {
        var function = functionItem as ExecutableFunction;
        if (function != null)
        {
          if (function.FunctionId == functionId)
          {
            return function;
          }
          
          continue;
        }
        
        var group = functionItem as FunctionGroup;
        if (group != null)
        {
          var subFunction = GetFunction(functionId, group.FunctionItems);
          if (subFunction != null)
          {
            return subFunction;
          }
        }
      }
      
      return null;
    }
    
    /// <summary>
    /// Unlike GetFunction, only the top-level items are searched, so a UI function inside a group
    /// is not found. The first UI function whose ApplicationId equals the argument is returned;
    /// those without an ApplicationId are skipped.
    /// </summary>
    private UiFunction GetUiFunction(ApplicationId applicationId)
    {
      var functions = this.DTMFunctions;
      if (functions == null)
      {
        return null;
      }
      
      UiFunction uiFunction = null;
      foreach (var functionItem in functions.FunctionItems)
      {
        var func = functionItem as UiFunction;
        if (func != null)
        {
          if (func.ApplicationId != null)
          {
            if (func.ApplicationId == applicationId)
            {
              uiFunction = func;
              break;
            }
          }
        }
      }
      
      return uiFunction;
    }

    /// <summary>
    /// Completion callback of WriteDtmDeviceData, handling the outcome as the read callback does: a
    /// cancel gives an empty result, an FdtException a result carrying it, and other exceptions a
    /// RuntimeFrameException. Pending state is cleared before the handler taken from the async
    /// state is called.
    /// </summary>
    private void OnTimeoutWriteDtmDeviceDataFinished(IAsyncResult state)
    {
      AsyncOperationResult<FdtList<ResponseInfo>> operationResult;
      try
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.IDeviceDataEndWriteCall);
        operationResult = new AsyncOperationResult<FdtList<ResponseInfo>>(
          this.DtmContainer.Dtm.DeviceData.EndWrite(state)
          );
      }
      catch(FdtOperationCancelledException)
      {
        this.LogDtmEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.ReadDeviceDataCancelled);
        operationResult = new AsyncOperationResult<FdtList<ResponseInfo>>();
      }
      catch(FdtException ex)
      {
        operationResult = new AsyncOperationResult<FdtList<ResponseInfo>>(ex);
      }
      catch(Exception e)
      {
        operationResult = new AsyncOperationResult<FdtList<ResponseInfo>>(new RuntimeFrameException(this, DtmRuntimeFdt3Resources.ReadDeviceDataOperationFailed, e));
      }
      finally
      {
        this.WriteDeviceDataTimeoutAsyncResult = null;
        this.DtmDeviceDataWritten = false;
      }
      
      var finishedAction = state.AsyncState as WriteDtmDeviceDataFdt3FinishedHandler;

      if (finishedAction != null)
      {
        finishedAction(this.DTMID, operationResult);
      }
    }

    /// <summary>
    /// Forwards to the container's log, so it can be used only while a container is set, between
    /// Init and the end of Dispose.
    /// </summary>
    private void LogDtmEvent(LogEventTypeEnum logType, string logMessage, params object[] args)
    {
      this.dtmContainer.LogDtmEvent(logType, logMessage, args);
    }
  }
}
