/*
 * Drives one FDT3 DTM object through its lifecycle: loading it, initializing it, bringing it to
 * running, enabling and stopping communication, and releasing it. The protected State... methods
 * are called in that order by subclasses. Most of them call the DTM and then record the new
 * Fdt3DtmState through ChangeDtmState, which updates the field under _stateMachineLock, logs,
 * notifies the lifetime callback, and then raises the container's state-changed event outside the
 * lock. The reported DTMState is derived from three inputs: the FDT3 state, the online state
 * pushed by the DTM's events, and a busy counter. Event handlers are attached in two groups, core
 * ones right after creation and data-area ones once running. Start-up and release failures go
 * through ShutdownDtmAfterError, which detaches the handlers, disposes the DTM and ends in
 * Released.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Datatype;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Frame;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt3.Contracts;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.DtmRuntime.Fdt3.Utilities;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt3;
using ISynchronizationContext = MelmeNix.Runtime.Utilities.ISynchronizationContext;
using CommunicationError = Fdt.Communication.CommunicationError;

namespace MelmeNix.DtmRuntime.Fdt3.Project
{
  /// <summary>
  /// Abstract base for FDT3 DTM containers; subclasses drive the protected transitions and may
  /// override the empty change hooks, which receive the DTM's data-area events once the DTM is
  /// running.
  /// </summary>
  internal abstract class DtmStateMachineFdt3 : DtmContainerBase
  {
    // This prevents the garbage collector from disposing the callback object before the DTM releases it
    protected readonly IDtmLifeTimeCallback _lifeTimeCallback;
    /// <summary>
    /// Guards writes of the FDT3 state, the check-then-act steps in the transition methods, and the
    /// swap of the DTM reference in ReleaseDtm. Monitor locks are reentrant, so SetFdt3DtmState can
    /// take it again while a caller already holds it.
    /// </summary>
    private readonly object _stateMachineLock = new object();
    /// <summary>
    /// Nesting counter for SetDtmBusyState; while it is above zero, DTMState reports Busy whatever
    /// the FDT3 state is.
    /// </summary>
    private int _busyState;
    /// <summary>
    /// Written only through SetFdt3DtmState, so every change is logged and passed to
    /// OnStateChanged.
    /// </summary>
    private Fdt3DtmState _fdt3DtmState;
    /// <summary>
    /// Communication channel handed to EnableCommunication2; it is disposed and cleared in the
    /// stop-communication callback.
    /// </summary>
    private ICommunicationChannelProxy _enabler;
    /// <summary>
    /// Last online state reported by the DTM's OnlineStateChanged event; it only affects DTMState
    /// while the FDT3 state is CommunicationAllowed or Disconnecting.
    /// </summary>
    private OnlineState _onlineState;

    /// <summary>
    /// Null before LoadDtm succeeds and again after ReleaseDtm.
    /// </summary>
    private IDtm3 _dtm;

    /// <summary>The container's events with their raising methods (the base gives them as IDtmProxyEvents).</summary>
    public new DTMProxyEvents Events => _dtmContainerEvents;
    /// <summary>
    /// Same object as DtmData, viewed through the FDT3 interface so bus addresses can be stored per
    /// protocol.
    /// </summary>
    private IDtmDataFdt3 _dtmDataFdt3;

    /// <summary>
    /// Requires dtmProject to implement IDtmDataFdt3; a null argument gives ArgumentNullException,
    /// and any other type gives ArgumentException. The lifetime callback is not checked here.
    /// Setting Initial calls the virtual OnStateChanged, so a subclass override already runs before
    /// the subclass constructor body.
    /// </summary>
    protected DtmStateMachineFdt3(IBaseAspects baseAspects, IDtmLifeTimeCallback lifeTimeCallback, IDtmData dtmProject) : base(baseAspects)
    {
      if (dtmProject == null)
      {
        throw new ArgumentNullException(nameof(dtmProject));
      }

      _lifeTimeCallback = lifeTimeCallback;
      // The online state is set before the first FDT3 state so that OnStateChanged, triggered at
      // the end of the constructor, sees a defined value.
      SetOnlineState(OnlineState.Offline);

      DtmData = dtmProject;
      SetDtmDataFdt3(dtmProject as IDtmDataFdt3 ?? throw new ArgumentException(@"The parameter isn't null but not of the DTM data interface type for FDT3 containers!", nameof(dtmProject)));

      SetFdt3DtmState(Fdt3DtmState.Initial);
    }

    #region Properties
    public Fdt3DtmState Fdt3DtmState
    {
      get { return _fdt3DtmState; }
    }

    /// <summary>
    /// Runs OnStateChanged inside the lock, so the lifetime callbacks it makes also execute while
    /// _stateMachineLock is held.
    /// </summary>
    private void SetFdt3DtmState(Fdt3DtmState value)
    {
      lock (_stateMachineLock)
      {
        _fdt3DtmState = value;
        OnStateChanged(value, OnlineState);
      }
    }

    /// <summary>
    /// Disconnecting still counts as online, because communication is only fully stopped once the
    /// stop-communication callback sets Running.
    /// </summary>
    public bool IsOnline
    {
      get
      {
        var state = Fdt3DtmState;
        return state == Fdt3DtmState.CommunicationAllowed || state == Fdt3DtmState.Disconnecting;
      }
    }

    public OnlineState OnlineState
    {
      get { return _onlineState; }
    }

    private void SetOnlineState(OnlineState value)
    {
      _onlineState = value;
    }

    public bool IsBusy
    {
      get { return _busyState > 0; }
    }

    public IDtm3 Dtm
    {
      get { return _dtm; }
    }

    private void SetDtm(IDtm3 value)
    {
      _dtm = value;
    }

    public DTMStateEnum DTMState
    {
      get { return GetDtmState(); }
    }

    /// <summary>
    /// Casts the device type info directly, so type info that is not an FDT3 provider throws
    /// InvalidCastException rather than returning false.
    /// </summary>
    public bool IsDtmInstalled
    {
      get { return ((ITypeInfoProviderFdt3)DtmData.DeviceTypeInfo).DtmRef != null; }
    }

    protected IDtmDataFdt3 DtmDataFdt3
    {
      get { return _dtmDataFdt3; }
    }

    private void SetDtmDataFdt3(IDtmDataFdt3 value)
    {
      _dtmDataFdt3 = value;
    }
    #endregion

    /// <summary>
    /// Throws DTMNotInstalledException, naming the device type, when the type info has no DTM
    /// reference. LoadDtm calls it before using that reference.
    /// </summary>
    internal void ValidateDtmIsInstalled()
    {
      if (!IsDtmInstalled)
      {
        var msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmNotInstalledExceptionNoAssemblyInfo, DtmData.DeviceTypeInfo.Name);
        throw new DTMNotInstalledException(this, DtmId, msg);
      }
    }

    /// <summary>
    /// The counter never drops below zero, so extra false calls are harmless. For example, true,
    /// true, false leaves 1, and the state stays Busy. Each call raises the state-changed event
    /// with the state computed after the change.
    /// </summary>
    public void SetDtmBusyState(bool isBusy)
    {
      if (isBusy)
      {
        _busyState++;
      }
      else
      {
        if (_busyState > 0)
          _busyState--;
      }

      var dtmState = DTMState;
      RaiseDtmStateChanged(dtmState);
    }

    #region ActiveProtocols

    /// <summary>
    /// Initializes the ActiveProtocols property from the IDtm.NetworkData property.
    /// This method may only be called after the DTM has transitioned to "Running" or "CommunicationAllowed" state
    /// </summary>
    /// <returns>false if the DTM is in an incompatible state, true if successful</returns>
    public bool InitializeActiveProtocols()
    {
      // Holds the lock so that the state check and the read from the DTM see the same state.
      lock (_stateMachineLock)
      {
        var runtimestate = Fdt3DtmState;
        if (runtimestate != Fdt3DtmState.Running && runtimestate != Fdt3DtmState.CommunicationAllowed)
        {
          return false;
        }

        var activeprotocols = Dtm.NetworkData.ActiveProtocols;

        // A DTM that reports no active protocols leaves ActiveProtocols null, and the method then
        // returns false even though the state was valid.
        ActiveProtocols = activeprotocols?.ToBusProtocolCollection();

        return ActiveProtocols != null;
      }
    }

    /// <summary>
    /// Does nothing outside Running and CommunicationAllowed. Exceptions from the DTM are logged
    /// and not rethrown. Because the cached ActiveProtocols is assigned only after the DTM accepted
    /// the list, a failure leaves the cache unchanged.
    /// </summary>
    public void SetActiveProtocolsToDtm(IEnumerable<BusProtocol> activeProtocols)
    {
      lock (_stateMachineLock)
      {
        var runtimestate = Fdt3DtmState;
        if (runtimestate != Fdt3DtmState.Running && runtimestate != Fdt3DtmState.CommunicationAllowed)
        {
          //The state machine is not in a compatible state
          return;
        }

        try
        {
          LogEvent(LogEventTypeEnum.Information, @"Start: Set active protocol of DTM using network data interface");

          //Convert protocol guids to BusCategories
          var activeProtocolIdsList = activeProtocols.ToList();
          Dtm.NetworkData.ActiveProtocols = activeProtocolIdsList.ToBusCategoryList(BusCategory.CategoryType.BusProtocol);

          //Take over list to state machine member variable
          ActiveProtocols = activeProtocolIdsList.AsReadOnly();
        }
        catch (Exception ex)
        {
          LogEvent(LogEventTypeEnum.Error, string.Format(CultureInfo.InvariantCulture, @"DTM is throwing an exception while being called for active protocols, Exception occured = [{0}]", ex.Message));
        }
      }
    }

    #endregion

    #region Callbacks from DTM

    /// <summary>
    /// The log label carries the online state only for CommunicationAllowed, for example
    /// "CommunicationAllowed.Connected"; other states are logged by name alone. Running reports the
    /// container as started, and Releasing and Released are reported to the lifetime callback. All
    /// other states only log.
    /// </summary>
    protected virtual void OnStateChanged(Fdt3DtmState newState, OnlineState onlineState)
    {
      var newstr = newState == Fdt3DtmState.CommunicationAllowed ? $@"{newState}.{onlineState}" : $@"{newState}";
      var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineOnStateChangedDTMStateHasChangedToX, newstr);
      LogEvent(LogEventTypeEnum.Information, message);

      if (newState == Fdt3DtmState.Running)
      {
        // DTM is to be visible for the user now
        _lifeTimeCallback.OnContainerStarted((IDtmContainerFdt3)this, true);
      }

      if (newState == Fdt3DtmState.Releasing)
      {
        _lifeTimeCallback.OnContainerReleasing((IDtmContainerFdt3)this);
      }
      else if (newState == Fdt3DtmState.Released)
      {
        _lifeTimeCallback.OnContainerReleased((IDtmContainerFdt3)this, true);
      }
    }

    /// <summary>
    /// These hooks are empty here. The matching Handle... methods call them after logging, once
    /// RegisterRunningEventHandlers has subscribed to the DTM's data areas.
    /// </summary>
    protected virtual void OnNetworkDataAddressInfoChanged(Guid bussystemId, Guid deviceInstanceTag, FdtList<IdReference> addresses)
    {
    }

    protected virtual void OnNetworkDataInfoChanged(Guid bussystemId, Guid guid, FdtList<IdReference> ids)
    {
    }

    protected virtual void OnDeviceDataInfoChanged(Guid deviceInstanceTag, FdtList<IdReference> ids)
    {
    }

    protected virtual void OnInstanceDataValueChanged(Guid deviceInstanceTag, FdtList<IdReference> ids)
    {
    }

    protected virtual void OnInstanceDataInfoChanged(Guid deviceInstanceTag, FdtList<IdReference> ids)
    {
    }

    protected virtual void OnProcessDataChanged(Guid deviceInstanceTag, Guid guid, FdtList<IdReference> ids)
    {
    }

    protected virtual void OnFunctionsChanged(Guid functions, FunctionInfo functionInfo)
    {
    }

    protected virtual void OnChannelsChanged(Guid channels, CommunicationChannelInfo communicationChannelInfo)
    {
    }

    #endregion

    #region State functions

    /// <summary>
    /// Builds the loading info from the FDT3 type info and lets the resolved object loader create
    /// the DTM proxy. DtmId is parsed with new Guid, so an id that is not a GUID string throws
    /// FormatException. StateFromInitialToCreated wraps that in a DTMStartException.
    /// </summary>
    protected virtual IDtm3 LoadDtm()
    {
      var fdt3TypeInfoProvider = (ITypeInfoProviderFdt3)DtmData.DeviceTypeInfo;
      // Validation comes before the message below, because that message dereferences DtmRef.
      ValidateDtmIsInstalled();

      var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineLoadDtmCreatingDtmObject, fdt3TypeInfoProvider.DtmRef.AssemblyInfo.Name, fdt3TypeInfoProvider.DtmRef.AssemblyInfo.Path, fdt3TypeInfoProvider.DtmRef.ClassName);
      LogEvent(LogEventTypeEnum.StateMachine, message);

      var info = new DtmObjectLoadingInfo()
      {
        DtmTypeId = fdt3TypeInfoProvider.DtmTypeId,
        DtmRootPath = fdt3TypeInfoProvider.DtmRootPath,
        DtmObjectRef = fdt3TypeInfoProvider.DtmRef,
        DtmSystemTag = new Guid(DtmId)
      };

      return IocContainer.Resolve<IObjectLoader>(true).CreateDtmProxy(info);
    }

    /// <summary>
    /// Loads the DTM, restores its trace level, and attaches the core event handlers before
    /// reporting Created. A not-installed error is rethrown unchanged, and other load errors are
    /// wrapped in DTMStartException. In both cases the state stays Initial.
    /// </summary>
    protected void StateFromInitialToCreated()
    {
      try
      {
        // When the caller lacks access to the synchronization context, this thread's UI culture is
        // set to the user's culture before the DTM is loaded on it.
        var syncContext = IocContainer.Resolve<ISynchronizationContext>(false);
        if (syncContext != null)
        {
          if (!syncContext.HasAccess)
          {
            var userInfo = IocContainer.Resolve<IBaseAspects>(false);
            if (userInfo != null)
            {
              Thread.CurrentThread.CurrentUICulture = userInfo.UserInformation.Culture;
            }
          }
        }

        SetDtm(LoadDtm());

        // this setting restores the last DTM trace level for usage of the logger.
        int traceLevel = Settings.GetSetting(FdtSettings.TracingLastDTMTraceLevel, 0);
        Dtm.TraceLevel = (TraceEventType)traceLevel;
      }
      catch (DTMNotInstalledException)
      {
        LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateFromInitialToCreatedDtmNotInstalled);
        throw;
      }
      catch (Exception ex)
      {
        LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateFromInitialToCreatedFailedToLoadDtm);
        throw new DTMStartException(this, DtmId, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateFromInitialToCreatedFailed, ex);
      }

      // If the handlers cannot be attached, the loaded DTM is disposed again. No state change is
      // made, so the container remains Initial.
      try
      {
        RegisterEventHandlers(true);
      }
      catch (Exception ex)
      {
        ReleaseDtm();
        throw new DTMStartException(this, DtmId, @"Registration of event handlers per FDT3 interface failed!", ex);
      }
      ChangeDtmState(Fdt3DtmState.Created);
    }

    /// <summary>
    /// Transition from Created state to Initialized state
    /// </summary>
    /// <exception cref="DTMStartException">if initialization fails</exception>
    protected void StateFromCreatedToInitialized(IFrame frame)
    {
      try
      {
        var fdt3TypeInfoProvider = (ITypeInfoProviderFdt3)DtmData.DeviceTypeInfo;
        var userInfo = InternalFactoryFdt3.CreateFdtUserInfo(UserInformation, IocContainer.Resolve<IDtmRuntimeProject>(true).ProjectName);
        Dtm.Init(fdt3TypeInfoProvider.DtmRootPath, fdt3TypeInfoProvider.DtmInitData, SystemTag, userInfo, frame);
      }
      catch (Exception ex)
      {
        LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateFromCreatedToInitializedTheDtmThrewAnExceptionDuringCallOfIDtmInit);

        ShutdownDtmAfterError();

        throw new DTMStartException(this, DtmId, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateFromCreatedToInitializedFailed, ex);
      }
      ChangeDtmState(Fdt3DtmState.Initialized);
    }

    /// <summary>
    /// Transition from Initialized state to Running state.
    /// </summary>
    /// <exception cref="DTMStartException">if initialization fails</exception>
    protected void StateFromInitializedToRunning(bool newDevice, bool migrateToNewVersion, Dictionary<TopologyNode, TopologyNode> nodesChanged)
    {
      try
      {
        // New-device path: InitData, then DataInitialized, then an asynchronous configuration.
        // Running is set only in the completion callback, so the method can return while the state
        // is still DataInitialized.
        if (newDevice)
        {
          var fdt3Type = ((ITypeInfoProviderFdt3)DtmData.DeviceTypeInfo).Fdt3TypeInfo;
          LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmInitData);
          Dtm.InitData(fdt3Type.Id, DtmData.PersistentData);

          ChangeDtmState(Fdt3DtmState.DataInitialized);

          LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmBeginConfiguration);
          // Errors in EndConfiguration or Run are logged and end in ShutdownDtmAfterError; they
          // are never thrown to the caller of this method.
          Dtm.BeginConfiguration(null, asyncResult =>
          {
            try
            {
              LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmEndConfiguration);
              Dtm.EndConfiguration(asyncResult);
            }
            catch (Exception ex)
            {
              var msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineConfigurationCallbackDtmThrewExceptionDuringEndConfigurationCall, ex);
              LogEvent(LogEventTypeEnum.Error, msg, ex);

              ShutdownDtmAfterError();
              return;
            }

            try
            {
              LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmRun);
              Dtm.Run();
            }
            catch (Exception ex)
            {
              var msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineConfigurationCallbackDtmThrewExceptionDuringRunCall, ex);
              LogEvent(LogEventTypeEnum.Error, msg, ex);

              ShutdownDtmAfterError();
              return;
            }

            // retrieve bus address information from DTM to restore possible last used relationship
            var requiredProtocols = DtmData.DeviceTypeInfo.RequiredProtocols;
            foreach (var activeProtocol in requiredProtocols)
            {
              try
              {
                var addressInfo = Dtm.NetworkData.GetAddressInfo(activeProtocol.ProtocolId);
                if (addressInfo != null)
                {
                  // set up the device attachment to the bus system.                        
                  DtmDataFdt3.SetFdt3BusAddress(activeProtocol.ProtocolId, addressInfo);
                  // force writing of address into database to keep the restored setup in case of subsequent crash of host process.
                  DtmData.Flush();
                }
              }
              catch
              {
                // GetAddressInfo can throw an exception
              }
            }

            // Running handlers are attached before Running is reported, so subscribers reacting to
            // the state change already see data-area events forwarded.
            RegisterRunningEventHandlers(true);

            ChangeDtmState(Fdt3DtmState.Running);
          }, null);
        }
        else
        {
          // Existing-device path: the node mapping is converted only when migrating or importing;
          // otherwise it stays null.
          FdtList<ChangedTopologyNodes> fdtNodesChanged = null;
          var isImported = DtmData.ImportedButNotStarted;

          if (migrateToNewVersion || isImported)
          {
            LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmLoadData2);

            // prepare list of changed nodes if required
            if (nodesChanged != null && nodesChanged.Count > 0)
            {
              fdtNodesChanged = new FdtList<ChangedTopologyNodes>();
              foreach (var topNode in nodesChanged)
              {
                var newChangedNode = new ChangedTopologyNodes(topNode.Key, topNode.Value);
                fdtNodesChanged.Add(newChangedNode);
              }

              fdtNodesChanged = fdtNodesChanged.GetValidList();
            }
          }
          else
          {
            LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmLoadData);
          }

          // Selects the LoadData variant. Data from another DTM version goes through the overload
          // with the device type ID, and the migration mark is then reset. Imported data is loaded
          // with the migration flag forced to true, and the import mark is cleared. All other data
          // is loaded with the caller's migrateToNewVersion flag.
          if (DtmData.MigrationInfo == MigrationInfo.MigrateDtm)
          {
            // In this case the persistent data is from another DTM version
            Dtm.LoadData(base.DtmDeviceTypeInfo.ID, DtmData.PersistentData);
            DtmData.ResetMigrationState();
          }
          else if (isImported)
          {
            Dtm.LoadData(DtmData.PersistentData, true, fdtNodesChanged);
            DtmData.ImportedButNotStarted = false;
          }
          else
          {
            Dtm.LoadData(DtmData.PersistentData, migrateToNewVersion, fdtNodesChanged);
          }

          RegisterRunningEventHandlers(true);

          ChangeDtmState(Fdt3DtmState.Running);

          // Perform only if DTM is no gateway type
          if (DtmDeviceTypeInfo.DTMType != DtmCategory.Bridge)
            InitializeBusAddressAfterLoad();
        }
      }
      catch (Exception ex)
      {
        var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateFromInitializedToRunningAnExceptionOccuredWhileDtmWasBroughtToRunningState, ex);
        LogEvent(LogEventTypeEnum.Error, message, ex);

        ShutdownDtmAfterError();

        throw new DTMStartException(this, DtmId, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateFromInitializedToRunningFailed, ex);
      }
    }

    /// <summary>
    /// Transition from any state to Releasing state.
    /// Asynchronous operation, finally the container will be removed from its owner.
    /// </summary>
    protected void StateXxxToReleasing()
    {
      var providedState = DTMState;
      var outsider = false;
      try
      {
        lock (_stateMachineLock)
        {
          if (Fdt3DtmState != Fdt3DtmState.Initial && Fdt3DtmState != Fdt3DtmState.Releasing && Fdt3DtmState != Fdt3DtmState.HardwareReleasing && Fdt3DtmState != Fdt3DtmState.Released)
          {
            LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmBeginRelease);
            RegisterRunningEventHandlers(false);
            // Releasing is set before BeginRelease is issued, because a synchronous completion
            // inside BeginRelease sets Released before the call returns.
            SetFdt3DtmState(Fdt3DtmState.Releasing);
            Dtm.BeginRelease(true, null, asyncResult =>
            {
              try
              {
                LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmEndRelease);
                Dtm.EndRelease(asyncResult);
                FinishRelease();
              }
              catch (Exception ex)
              {
                var msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineReleaseCallbackDtmThrewExceptionDuringEndReleaseCall, ex);
                LogEvent(LogEventTypeEnum.Error, msg, ex);

                ShutdownDtmAfterError();
              }
            }, null);

            // Read after BeginRelease, so it reflects a completion that already happened
            // synchronously. Both Releasing and Released map to NotExisting unless the busy
            // counter is set.
            providedState = DTMState;
            outsider = true;
          }
        }

        // The event is raised outside the lock, and only when a release was actually started.
        if (outsider)
        {
          RaiseDtmStateChanged(providedState);
        }
      }
      catch (Exception ex)
      {
        var msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateXXXToReleasingTheDtmThrewAnExceptionDuringBeginReleaseCall, ex);
        LogEvent(LogEventTypeEnum.Error, msg, ex);

        ShutdownDtmAfterError();
      }
    }

    /// <summary>
    /// Transition from Running state to CommunicationAllowed state.
    /// </summary>
    /// <exception cref="DTMOnlineRequestException">if Online requesting of the DTM fails</exception>
    protected void StateRunningToCommunicationAllowed(ICommunicationChannelProxy enabler, global::Fdt.Dtm.ConnectMode connectMode, DeviceTypeCheckMode deviceTypeCheckMode)
    {
      try
      {
        string msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmEnableCommunictaion, connectMode);
        LogEvent(LogEventTypeEnum.Information, msg);

        _enabler = enabler;
        Dtm.EnableCommunication2(enabler, connectMode, deviceTypeCheckMode);
        ChangeDtmState(Fdt3DtmState.CommunicationAllowed);
      }
      catch (Exception ex)
      {
        string msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateRunningToCommunicationAllowedDtmThrewExceptionDuringEnableCommunicationCall, ex);
        LogEvent(LogEventTypeEnum.Error, msg, ex);

        throw new DTMOnlineRequestException(this, DtmId, msg, ex);
      }
    }

    /// <summary>
    /// Transition from CommunicationAllowed state to Running state.
    /// </summary>
    /// <exception cref="DTMOfflineRequestException">if Offline requesting of the DTM fails</exception>
    protected void StateCommunicationAllowedToRunning(bool defaultPath)
    {
      try
      {
        DTMStateEnum oldState;

        lock (_stateMachineLock)
        {
          if (Fdt3DtmState != Fdt3DtmState.CommunicationAllowed &&
              Fdt3DtmState != Fdt3DtmState.Disconnecting)
          {
            return;
          }

          string msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmBeginStopCommunication, defaultPath);
          LogEvent(LogEventTypeEnum.Information, msg);

          // Pairs with OnDtmProgressOperationStopped, which runs in the callback's finally block
          // and also in the outer catch when starting the stop fails.
          OnDtmProgressOperationStarted();

          // Disconnecting is set before BeginStopCommunication, because the callback may set
          // Running before the call returns.
          var previousState = Fdt3DtmState;
          SetFdt3DtmState(Fdt3DtmState.Disconnecting);
          try
          {
            // Forwards each progress report's percentage and message to the container's progress
            // event.
            Dtm.BeginStopCommunication((progressInfo, state) =>
            {
              Events.OnDtmProgress(this, DtmId, progressInfo.PercentComplete, progressInfo.Message, false);
            },
            asyncResult =>
            {
              var exHappened = false;
              var bothSync = (bool)asyncResult.AsyncState;
              try
              {
                LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmEndStopCommunication);
                Dtm.EndStopCommunication(asyncResult);
              }
              catch (Exception ex)
              {
                exHappened = true;
                string msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStopCommunicationCallbackDtmThrewExceptionDuringEndStopCommunicationCall, ex);
                LogEvent(LogEventTypeEnum.Error, msg, ex);
              }
              finally
              {
                OnDtmProgressOperationStopped();
              }

              // Destroy enabler object here.
              if (_enabler is IDisposable)
              {
                ((IDisposable)_enabler).Dispose();
              }

              _enabler = null;
              if (exHappened && !bothSync)
              {
                ChangeDtmState(Fdt3DtmState.CommunicationAllowed);
                return;
              }

              try
              {
                LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.FdtInfoCallingIDtmDisableCommunication);
                Dtm.DisableCommunication();
              }
              catch (Exception ex)
              {
                string msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStopCommunicationCallbackDtmThrewExceptionDuringDisableCommunicationCall, ex);
                LogEvent(LogEventTypeEnum.Error, msg, ex);
              }

              ChangeDtmState(Fdt3DtmState.Running);
            }, defaultPath);
          }
          catch
          {
            SetFdt3DtmState(previousState);
            throw;
          }

          // Read while still holding the lock, so it matches the state left by the call above.
          oldState = DTMState;
        }

        RaiseDtmStateChanged(oldState);
      }
      catch (Exception ex)
      {
        OnDtmProgressOperationStopped();

        string msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2DtmStateMachineStateCommunicationAllowedToRunningDtmThrewExceptionDuringBeginStopCommunicationCall, ex);
        LogEvent(LogEventTypeEnum.Error, msg, ex);

        if (!defaultPath)
        {
          throw new DTMOfflineRequestException(this, DtmId, msg, ex);
        }
      }
    }

    #endregion

    #region Helper functions

    /// <summary>
    /// Accepts DataInitialized and every later non-release state, including Disconnecting; anything
    /// else throws Fdt3RuntimeException.
    /// </summary>
    protected void CheckConfiguringState()
    {
      Fdt3DtmState state = Fdt3DtmState;
      if (state != Fdt3DtmState.DataInitialized &&
          state != Fdt3DtmState.Running &&
          state != Fdt3DtmState.CommunicationAllowed &&
          state != Fdt3DtmState.Disconnecting)
      {
        throw new Fdt3RuntimeException(DtmRuntimeFdt3Resources.Fdt2RuntimeExceptionDtmIsNotAtLeastInConfiguringState);
      }
    }

    /// <summary>
    /// Errors while detaching handlers are ignored; this includes the InvalidOperationException
    /// thrown when no DTM is loaded. The container therefore always reaches Released, even when the
    /// DTM was already released, because ReleaseDtm then simply returns.
    /// </summary>
    protected void ShutdownDtmAfterError()
    {
      try
      {
        RegisterEventHandlers(false);
      }
      catch
      {
        // no action
      }

      ReleaseDtm();
      ChangeDtmState(Fdt3DtmState.Released);
    }

    protected bool IsDtmActive(string dtmId)
    {
      return _lifeTimeCallback.IsDtmActive(GuidConverter.StringToGuid(dtmId));
    }

    /// <summary>
    /// Nothing is logged when no logging aspect is available.
    /// </summary>
    protected void LogEvent(LogEventTypeEnum type, string message, params object[] data)
    {
      if (EventLoggingAspect == null)
      {
        return;
      }

      var logEvent = new LogEvent
      {
        Type = type,
        Source = InternalModuleInfo.ModuleName,
        DtmSystemGuiLabel = DtmData?.XmlParameterTag,
        DtmId = DtmId,
        Message = message,
        Data = data
      };

      EventLoggingAspect.LogEvent(logEvent);
    }

    /// <summary>
    /// Reports any change of the active protocols as a general DTM change.
    /// </summary>
    protected override void OnActiveProtocolsChanged(IReadOnlyCollection<BusProtocol> activeProtocols)
    {
      Events.OnDtmChanged(this, DtmId);
    }

    /// <summary>
    /// Completion step of a successful release; it detaches the core handlers, disposes the DTM and
    /// reports Released.
    /// </summary>
    private void FinishRelease()
    {
      try
      {
        RegisterEventHandlers(false);
      }
      catch
      {
        // no action
      }

      ReleaseDtm();
      ChangeDtmState(Fdt3DtmState.Released);
    }

    /// <summary>
    /// The reference is taken and cleared under the lock, so concurrent callers dispose the DTM at
    /// most once and later calls return early. Dispose runs outside the lock, and its errors are
    /// logged, not thrown.
    /// </summary>
    private void ReleaseDtm()
    {
      IDisposable disp;

      lock (_stateMachineLock)
      {
        if (Dtm == null)
        {
          return;
        }

        disp = Dtm as IDisposable;
        SetDtm(null);
      }

      try
      {
        if (disp != null)
        {
          disp.Dispose();
        }
      }
      catch (Exception ex)
      {
        LogEvent(LogEventTypeEnum.Error, @"Failed to release the DTM " + ex.GetType().Name + @", msg=" + ex.Message, ex);
      }
    }

    private void RaiseDtmStateChanged(DTMStateEnum oldState)
    {
      if (Events != null)
      {
        Events.OnDtmStateChanged(this, DtmId, oldState, null);
      }
    }

    /// <summary>
    /// The FDT3 state and the derived DTMState are computed together under the lock, while the
    /// event is raised after the lock is released, so subscribers do not run while holding it.
    /// </summary>
    private void ChangeDtmState(Fdt3DtmState newState)
    {
      DTMStateEnum dtmState;

      lock (_stateMachineLock)
      {
        SetFdt3DtmState(newState);
        dtmState = DTMState;
      }

      RaiseDtmStateChanged(dtmState);
    }

    /// <summary>
    /// Busy overrides every FDT3 state. For example, CommunicationAllowed with online state
    /// Connected gives Online. Disconnecting with online state Offline gives CommunicationAllowed.
    /// An unlisted FDT3 state throws InvalidOperationException.
    /// </summary>
    private DTMStateEnum GetDtmState()
    {
      if (IsBusy)
      {
        return DTMStateEnum.Busy;
      }

      switch (Fdt3DtmState)
      {
        case Fdt3DtmState.Initial:
        case Fdt3DtmState.Releasing:
        case Fdt3DtmState.HardwareReleasing:
        case Fdt3DtmState.Released:
          return DTMStateEnum.NotExisting;
        case Fdt3DtmState.Created:
        case Fdt3DtmState.Initialized:
        case Fdt3DtmState.DataInitialized:
          return DTMStateEnum.Created;
        case Fdt3DtmState.Running:
          return DTMStateEnum.Running;
        case Fdt3DtmState.CommunicationAllowed:
        case Fdt3DtmState.Disconnecting:
          return GetOnlineDtmState();
        default:
          throw new InvalidOperationException(DtmRuntimeFdt3Resources.InvalidOperationExceptionDtmStateCannotBeEvaluated);
      }
    }

    /// <summary>
    /// Maps the DTM-reported online state; Connecting is already reported as Online, and
    /// Disconnected is reported as CommunicationAllowed.
    /// </summary>
    private DTMStateEnum GetOnlineDtmState()
    {
      switch (OnlineState)
      {
        case OnlineState.Offline:
        case OnlineState.Disconnected:
          return DTMStateEnum.CommunicationAllowed;
        case OnlineState.DeviceTypeCheckFailed:
          return DTMStateEnum.DeviceTypeCheckFailed;
        case OnlineState.Connecting:
        case OnlineState.Connected:
          return DTMStateEnum.Online;
        case OnlineState.Disconnecting:
          return DTMStateEnum.Disconnecting;
        case OnlineState.ConnectionLost:
          return DTMStateEnum.ConnectionLost;
        default:
          throw new InvalidOperationException(DtmRuntimeFdt3Resources.InvalidOperationExceptionDtmStateCannotBeEvaluated);
      }
    }
    #endregion

    #region event handling of the DTM

    /// <summary>
    /// Requires a loaded DTM and throws InvalidOperationException otherwise. Subscription errors
    /// are logged and rethrown, so StateFromInitialToCreated can abort the start.
    /// </summary>
    private void RegisterEventHandlers(bool subscribe)
    {
      var dtm = Dtm;
      if (dtm == null)
      {
        throw new InvalidOperationException();
      }

      try
      {
        if (subscribe)
        {
          dtm.ActiveTypeChanged += OnTypeChanged;
          dtm.DeviceTypeCheckFinished += OnDeviceTypeCheckFinished;
          dtm.OnlineStateChanged += OnDtmOnlineStateChanged;
        }
        else
        {
          dtm.ActiveTypeChanged -= OnTypeChanged;
          dtm.DeviceTypeCheckFinished -= OnDeviceTypeCheckFinished;
          dtm.OnlineStateChanged -= OnDtmOnlineStateChanged;
        }
      }
      catch (Exception ex)
      {
        var msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ExceptionOccuredWhileRegisteringDtmEventHandlers, ex);
        if (!subscribe)
        {
          msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ExceptionOccuredWhileUnregisteringDtmEventHandlers, ex);
        }
        LogEvent(LogEventTypeEnum.Error, msg, ex);
        throw;
      }
    }

    /// <summary>
    /// Each data area the DTM does not provide is skipped. Unlike the core handlers, errors here
    /// are logged and swallowed, so a start or release continues even if subscribing fails.
    /// </summary>
    private void RegisterRunningEventHandlers(bool subscribe)
    {
      var dtm = Dtm;
      if (dtm == null)
      {
        throw new InvalidOperationException();
      }

      try
      {
        var networkData = Dtm.NetworkData;
        var deviceData = Dtm.DeviceData;
        var instanceData = Dtm.InstanceData;
        var processData = Dtm.ProcessData;
        var functions = Dtm.Functions;
        var channels = dtm.Channels;

        if (subscribe)
        {
          if (networkData != null)
          {
            networkData.AddressInfoChanged += HandleNetworkDataAddressInfoChanged;
            networkData.NetworkDataInfoChanged += HandleNetworkDataInfoChanged;
          }
          if (deviceData != null)
          {
            deviceData.DataInfoChanged += HandleDeviceDataInfoChanged;
          }
          if (instanceData != null)
          {
            instanceData.DataInfoChanged += HandleInstanceDataInfoChanged;
            instanceData.DataValueChanged += OnDataValueChanged;
          }
          if (processData != null)
          {
            processData.ProcessDataChanged += HandleProcessDataChanged;
          }
          if (functions != null)
          {
            functions.FunctionsChanged += HandleFunctionsChanged;
          }
          if (channels != null)
          {
            channels.ChannelsChanged += HandleChannelsChanged;
          }
        }
        else
        {
          if (networkData != null)
          {
            networkData.AddressInfoChanged -= HandleNetworkDataAddressInfoChanged;
            networkData.NetworkDataInfoChanged -= HandleNetworkDataInfoChanged;
          }
          if (deviceData != null)
          {
            deviceData.DataInfoChanged -= HandleDeviceDataInfoChanged;
          }
          if (instanceData != null)
          {
            instanceData.DataInfoChanged -= HandleInstanceDataInfoChanged;
            instanceData.DataValueChanged -= OnDataValueChanged;
          }
          if (processData != null)
          {
            processData.ProcessDataChanged -= HandleProcessDataChanged;
          }
          if (functions != null)
          {
            functions.FunctionsChanged -= HandleFunctionsChanged;
          }
          if (channels != null)
          {
            channels.ChannelsChanged -= HandleChannelsChanged;
          }
        }
      }
      catch (Exception ex)
      {
        var msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ExceptionOccuredWhileRegisteringDtmRunningEventHandlers, ex);
        if (!subscribe)
        {
          msg = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ExceptionOccuredWhileUnregisteringDtmRunningEventHandlers, ex);
        }
        LogEvent(LogEventTypeEnum.Error, msg, ex);
      }
    }

    /// <summary>
    /// Leaves the addresses alone when only the first active protocol already has a stored address,
    /// so other protocols are not queried in that case. For example, with protocols A and B where A
    /// has an address, the method returns before B is checked.
    /// </summary>
    public void InitializeBusAddressAfterLoad()
    {
      var runtimeState = Fdt3DtmState;
      if (runtimeState != Fdt3DtmState.Running && runtimeState != Fdt3DtmState.CommunicationAllowed)
      {
        return;
      }

      var networkData = Dtm.NetworkData;
      // A DTM without network data (a communication DTM at the top of the topology) has no bus address.
      if (networkData == null)
      {
        return;
      }

      // Check cached active protocols and call API, if list is empty
      IReadOnlyCollection<BusProtocol> protocols = ActiveProtocols;
      // Falls back to the DTM's own list when the cache is null or empty; the cache is updated
      // only when the DTM returns a list.
      if (protocols == null || !protocols.Any())
      {
        protocols = networkData.ActiveProtocols?.ToBusProtocolCollection();
        if (protocols != null)
        {
          ActiveProtocols = protocols;
        }
      }

      if (protocols == null || !protocols.Any())
      {
        return;
      }

      // if already initialized, exit silently
      if (DtmDataFdt3.GetFdt3BusAddress(protocols.First().ProtocolId) != null)
      {
        return;
      }

      LogEvent(LogEventTypeEnum.StateMachine, @"No faulty bus configuration request detected");

      var dataChanged = false;

      foreach (var busProtocol in protocols)
      {
        var protocolId = busProtocol.ProtocolId;
        AddressInfo addressInfo = null;

        // Only FdtOperationFailedException is logged and skipped; any other exception from
        // GetAddressInfo propagates to the caller.
        try
        {
          addressInfo = networkData.GetAddressInfo(protocolId);
        }
        catch (FdtOperationFailedException fdtEx)
        {
          var description = string.Format(@"Protocol/bus system '{0}' is and has no address assignment", busProtocol.Name);
          LogEvent(LogEventTypeEnum.Error, description, fdtEx);
        }

        if (addressInfo != null)
        {
          DtmDataFdt3.SetFdt3BusAddress(protocolId, addressInfo);
          dataChanged = true;
        }
      }

      // The change events are raised once, after the loop, and only if at least one address was
      // stored.
      if (dataChanged)
      {
        Events.OnDtmChanged(this, DtmId);
        Events.OnDtmParameterChanged(this, DtmId);
      }
    }

    /// <summary>
    /// Returns the address stored in the project data; the DTM is not asked.
    /// </summary>
    public AddressInfo GetAddressInfo(Guid protocolId)
    {
      return DtmDataFdt3.GetFdt3BusAddress(protocolId);
    }

    /// <summary>
    /// Updates only the online state; the FDT3 state stays as it is. OnStateChanged is called with
    /// the current FDT3 state, so when that state is Running, Releasing or Released, its lifetime
    /// callback fires again.
    /// </summary>
    private void OnDtmOnlineStateChanged(Guid deviceInstanceTag, OnlineState newOnlineState, CommunicationError communicationError)
    {
      var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedDtmOnlineStateChanged, deviceInstanceTag, newOnlineState, communicationError?.ErrorDescriptor != null ? communicationError.ErrorDescriptor : "undefined");
      LogEvent(LogEventTypeEnum.Information, message);

      DTMStateEnum oldState;

      lock (_stateMachineLock)
      {
        SetOnlineState(newOnlineState);
        OnStateChanged(Fdt3DtmState, newOnlineState);
        oldState = DTMState;
      }
      RaiseDtmStateChanged(oldState);
    }

    private void OnDeviceTypeCheckFinished(Guid deviceInstanceTag, DeviceTypeCheckResult deviceTypeCheckResult)
    {
      LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedDtmDeviceTypeCheckFinished);
    }

    /// <summary>
    /// A null type info is logged as "undefined" but still passed to the factory. The factory
    /// combines the new type info with the current provider, and the result becomes the active
    /// device type info of the project data.
    /// </summary>
    private void OnTypeChanged(Guid deviceInstanceTag, TypeInfo newTypeInfo)
    {
      var newType = (newTypeInfo != null) ? newTypeInfo.Id.ToString() : "undefined";
      var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedDtmActiveTypeChanged, newType);

      // add new DTM device type to old one and release the old type (which is complete now) afterwards
      var activeTypeProvider = IocContainer.Resolve<IDtmRuntimeFactoryFdt3>(true).CreateTypeInfoProvider(newTypeInfo, (ITypeInfoProviderFdt3)DtmData.DeviceTypeInfo);
      DtmData.UpdateActiveDeviceTypeInfo(activeTypeProvider);

      LogEvent(LogEventTypeEnum.Information, message);
    }

    /// <summary>
    /// Each handler from here on logs the event and then forwards its arguments unchanged to the
    /// matching virtual hook.
    /// </summary>
    private void HandleNetworkDataAddressInfoChanged(Guid bussystemId, Guid deviceInstanceTag, FdtList<IdReference> addresses)
    {
      var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedNetworkDataAddressInfoChanged, deviceInstanceTag);
      LogEvent(LogEventTypeEnum.Information, message);

      OnNetworkDataAddressInfoChanged(bussystemId, deviceInstanceTag, addresses);
    }

    private void HandleNetworkDataInfoChanged(Guid bussystemId, Guid deviceInstanceTag, FdtList<IdReference> ids)
    {
      var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedNetworkDataInfoChanged, deviceInstanceTag);
      LogEvent(LogEventTypeEnum.Information, message);

      OnNetworkDataInfoChanged(bussystemId, deviceInstanceTag, ids);
    }

    private void HandleDeviceDataInfoChanged(Guid deviceInstanceTag, FdtList<IdReference> ids)
    {
      LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedDeviceDataInfoChanged);

      OnDeviceDataInfoChanged(deviceInstanceTag, ids);
    }

    private void OnDataValueChanged(Guid deviceInstanceTag, FdtList<IdReference> ids)
    {
      LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedInstanceDataValueChanged);

      OnInstanceDataValueChanged(deviceInstanceTag, ids);
    }

    private void HandleInstanceDataInfoChanged(Guid deviceInstanceTag, FdtList<IdReference> ids)
    {
      LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedInstanceDataInfoChanged);

      OnInstanceDataInfoChanged(deviceInstanceTag, ids);
    }

    private void HandleProcessDataChanged(Guid deviceInstanceTag, Guid ioDataTag, FdtList<IdReference> ids)
    {
      var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedProcessDataChanged);
      LogEvent(LogEventTypeEnum.Information, message);

      OnProcessDataChanged(deviceInstanceTag, ioDataTag, ids);
    }

    private void HandleFunctionsChanged(Guid functions, FunctionInfo functionInfo)
    {
      LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedFunctionsChanged);

      OnFunctionsChanged(functions, functionInfo);
    }

    private void HandleChannelsChanged(Guid channels, CommunicationChannelInfo communicationChannelInfo)
    {
      LogEvent(LogEventTypeEnum.Information, DtmRuntimeFdt3Resources.DtmStateMachineEventRaisedChannelsChanged);

      OnChannelsChanged(channels, communicationChannelInfo);
    }
    #endregion
  }
}
