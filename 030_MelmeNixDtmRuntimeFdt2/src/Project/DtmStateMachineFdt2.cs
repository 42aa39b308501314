using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Network;
using Fdt.Frame;
using Fdt.Frame.Storage;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt2;
using MelmeNix.DtmInterop.FdtAdapter;
using MelmeNix.DtmRuntime.Data;
using AddressInfo = Fdt.Dtm.Network.AddressInfo;
using BusCategory = Fdt.BusCategory;
using BusProtocol = MelmeNix.Runtime.BusProtocol;
using IdReference = Fdt.IdReference;
using ChannelsFdt2 = Fdt.Dtm.Channels.Channels;
using DataMapper = MelmeNix.DtmInterop.FdtAdapter.DataMapper;
using FunctionInfo = Fdt.Dtm.Functions.FunctionInfo;
using MelmeNix.DtmRuntime.Fdt2.Resources;

namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    /// <summary>
    /// State machine of the DTM object.
    /// </summary>
    internal abstract class DtmStateMachineFdt2 : DtmContainerBase
    {
        /// <summary>The container's events with their raising methods (the base gives them as IDtmProxyEvents).</summary>
        public new DTMProxyEvents Events => _dtmContainerEvents;

        protected readonly IDtmLifeTimeCallback _lifeTimeCallback;
        private readonly object _operationMutex = new object();
        private int _busyCounter;
        private Fdt2DtmState _fdt2DtmState;
        private OnlineState _onlineState;
        private IDtm _dtm;
        private string _dtmRootPath;
        private IDtmDataFdt2 _dtmDataFdt2;
        private ICommunicationChannelProxy _communicationChannelProxy;

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmStateMachineFdt2"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="lifeTimeCallback">The life time callback.</param>
        /// <param name="dtmData">The DTM data.</param>
        protected DtmStateMachineFdt2(IBaseAspects baseAspects, IDtmLifeTimeCallback lifeTimeCallback, IDtmData dtmData)
            : base(baseAspects)
        {
            if (dtmData == null)
                throw new ArgumentNullException(@"dtmData");

            // Setup internal state
            _lifeTimeCallback = lifeTimeCallback;
            // The container always starts with no communication. OnStateChanged and
            // EvaluateOnlineState read this value as soon as the first state change is raised.
            SetOnlineState(OnlineState.NoCommunication);
            DtmData = dtmData;
            // DtmData is assigned first, and the argument must also implement IDtmDataFdt2.
            // Otherwise construction fails here, before any state is set or any event is raised.
            SetDtmDataFdt2(dtmData as IDtmDataFdt2 ?? throw new ArgumentException(@"The 'dtmData' argument must implement 'MelmeNix.DtmRuntime.Data.IDtmDataFdt2'.", nameof(dtmData)));

            // MUST be last
            ChangeDtmState(Fdt2DtmState.Initial);
        }

        #endregion

        #region Properties
        /// <summary>
        /// Gets the state of the DTM.
        /// </summary>
        /// <value>
        /// The state of the DTM.
        /// </value>
        public Fdt2DtmState Fdt2DtmState => _fdt2DtmState;

        /// <summary>
        /// Sets the DTM state.
        /// </summary>
        /// <param name="state">The state to set.</param>
        private void SetDtmState(Fdt2DtmState state)
        {
            // All state writes go through this lock. ChangeDtmState and the transition methods
            // take the same mutex before calling here.
            lock (_operationMutex)
            {
                // Update change
                _fdt2DtmState = state;

                // OnStateChanged runs while _operationMutex is held, so the lifetime callbacks it
                // invokes run under the lock. The lock is re-entrant, so calls that come through
                // ChangeDtmState nest without blocking.
                OnStateChanged(state, OnlineState);
            }
        }

        /// <summary>
        /// Gets a value indicating whether DTM is online.
        /// </summary>
        /// <value>
        /// <c>true</c> if DTM is online; otherwise, <c>false</c>.
        /// </value>
        public bool IsOnline
        {
            get
            {
                // CommunicationStopPending still counts as online, because the DTM keeps its
                // channel until OnStopCommunication completes.
                switch (Fdt2DtmState)
                {
                    case Fdt2DtmState.CommunicationAllowed:
                    case Fdt2DtmState.CommunicationStopPending:
                        return true;
                    default:
                        return false;
                }
            }
        }

        /// <summary>
        /// Gets the online state.
        /// </summary>
        /// <value>
        /// The online state.
        /// </value>
        public OnlineState OnlineState => _onlineState;

        /// <summary>
        /// Sets the state of the online.
        /// </summary>
        /// <param name="state">The state to set.</param>
        private void SetOnlineState(OnlineState state)
        {
            _onlineState = state;
        }

        /// <summary>
        /// Gets a value indicating whether DTM is busy.
        /// </summary>
        /// <value>
        ///   <c>true</c> if DTM is busy; otherwise, <c>false</c>.
        /// </value>
        public bool IsBusy => _busyCounter > 0;

        /// <summary>
        /// Gets the DTM.
        /// </summary>
        /// <value>
        /// The DTM.
        /// </value>
        public IDtm Dtm => _dtm;

        /// <summary>
        /// Sets the DTM.
        /// </summary>
        /// <param name="dtm">The DTM.</param>
        private void SetDtm(IDtm dtm)
        {
            _dtm = dtm;
        }

        /// <summary>
        /// Gets the container state.
        /// </summary>
        /// <value>
        /// The state.
        /// </value>
        public DTMStateEnum DTMState => EvaluateDTMState();

        /// <summary>
        /// Gets a value indicating whether DTM is installed.
        /// </summary>
        /// <value>
        /// <c>true</c> if DTM is installed; otherwise, <c>false</c>.
        /// </value>
        public bool IsDtmInstalled => ((ITypeInfoProviderFdt2)DtmData.DeviceTypeInfo).DtmRef != null;

        /// <summary>
        /// Gets the DTM data as <see cref="IDtmDataFdt2"/> instance.
        /// DTM data instance is expected to implement this interface in all cases.
        /// </summary>
        /// <value>
        /// The <see cref="IDtmDataFdt2"/> instance.
        /// </value>
        protected IDtmDataFdt2 DtmDataFdt2 => _dtmDataFdt2;

        private void SetDtmDataFdt2(IDtmDataFdt2 dtmDataFdt2)
        {
            _dtmDataFdt2 = dtmDataFdt2;
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Validates whether the DTM is installed, i.e. dtm info is available.
        /// </summary>
        internal void ValidateDtmIsInstalled()
        {
            if (IsDtmInstalled)
                return;

            string errorString = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmNotInstalledExceptionNoAssemblyInfo, DtmData.DeviceTypeInfo.Name);
            throw new DTMNotInstalledException(this, DtmId, errorString);
        }

        /// <summary>
        /// Manages the DTM busy state.
        /// </summary>
        /// <param name="isDtmBusy">If <c>true</c> DTM is busy otherwise not.</param>
        public void SetDtmBusyState(bool isDtmBusy)
        {
            // The counter nests, so every true call needs a matching false call before IsBusy
            // clears. A surplus false call leaves the counter at zero instead of making it
            // negative.
            if (isDtmBusy)
                _busyCounter++;
            else
            {
                if (_busyCounter > 0)
                    _busyCounter--;
            }

            // Apply state change
            var state = DTMState;
            // The state reported here is evaluated after the counter changes. While the counter is
            // above zero, the value is Busy whatever the DTM state is.
            OnDtmStateChanged(state);
        }
        #endregion

        #region Application protocol

        /// <summary>
        /// Gets the protocols of a DTM and applies it to the device.
        /// </summary>
        /// <returns></returns>
        public bool InitializeActiveProtocols()
        {
            lock (_operationMutex)
            {
                // Verify that DTM is already/still loaded
                var dtmState = Fdt2DtmState;
                // Protocols are read only while the DTM is loaded and imported or online. In any
                // other state, nothing changes and false is returned.
                if (dtmState != Fdt2DtmState.ImportComplete && dtmState != Fdt2DtmState.CommunicationAllowed)
                    return false;

                var list = Dtm.NetworkData.ActiveProtocols;
                // When the DTM reports no protocol list, ActiveProtocols is reset to null and the
                // method returns false.
                ActiveProtocols = list != null ? Fdt2DatatypeHelper.ToBusProtocolCollection(list) : null;
                return list != null;
            }
        }

        /// <summary>
        /// Sets the protocols of a DTM and applies it to the device. This function can support additionally protocols added by the user.
        /// </summary>
        /// <returns></returns>
        public void SetActiveProtocolsToDtm(IEnumerable<BusProtocol> protocolInfos)
        {
            lock (_operationMutex)
            {
                // Verify that DTM is already/still loaded
                var dtmState = Fdt2DtmState;
                // The same state guard as InitializeActiveProtocols applies. Outside
                // ImportComplete and CommunicationAllowed, the call is silently ignored.
                if (dtmState != Fdt2DtmState.ImportComplete && dtmState != Fdt2DtmState.CommunicationAllowed)
                    return;
                try
                {
                    LogEvent(LogEventTypeEnum.Debug, @"Selecting protocols");

                    // Apply change to DTM
                    var protocolInfosAsList = protocolInfos.ToList();
                    // Every protocol is handed to the DTM as a Preferred bus category.
                    Dtm.NetworkData.ActiveProtocols = Fdt2DatatypeHelper.ToBusCategoryList(protocolInfosAsList, Fdt.BusCategory.CategoryType.Preferred);

                    // Grab actual protocols for external caller
                    ActiveProtocols = protocolInfosAsList.AsReadOnly();
                }
                catch (Exception ex)
                {
                    // Failures are logged and swallowed, so callers get no indication that the
                    // protocols were not applied.
                    LogEvent(LogEventTypeEnum.Error, string.Format(CultureInfo.InvariantCulture, @"An exception occured while setting active protocols: {0}", ex.Message));
                }
            }
        }
        #endregion

        #region Event Handler
        /// <summary>
        /// Raised when state of container has changed.
        /// </summary>
        /// <param name="state">The state.</param>
        /// <param name="onlineState">The online state.</param>
        protected virtual void OnStateChanged(Fdt2DtmState state, OnlineState onlineState)
        {
            // The online state is only added to the log text while communication is allowed. In
            // other states it carries no meaning.
            var onlineStateString = state == Fdt2DtmState.CommunicationAllowed
                ? string.Format(CultureInfo.InvariantCulture, @"{0} ; {1}", state, onlineState)
                : string.Format(CultureInfo.InvariantCulture, @"{0}", state);

            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineOnStateChangedDTMStateHasChangedToX, onlineStateString);
            LogEvent(LogEventTypeEnum.Debug, message);

            // Only Running, ReleasePending and Disposed reach the lifetime callback. All other
            // states are just logged.
            if (state == Fdt2DtmState.Running)
            {
                // Raise event for creation finished
                _lifeTimeCallback.OnContainerStarted((IDtmContainer)this, true);
                return;
            }
            if (state == Fdt2DtmState.ReleasePending)
            {
                // Raise event for release initiated
                _lifeTimeCallback.OnContainerReleasing((IDtmContainer)this);
                return;
            }
            if (state == Fdt2DtmState.Disposed)
            {
                // Raise event for release finished
                _lifeTimeCallback.OnContainerReleased((IDtmContainer)this, true);
            }
        }

        /// <summary>
        /// Is raised when network data address information has changed, e.g. change in instances.
        /// </summary>
        protected virtual void OnNetworkDataAddressInfoChanged(Guid busTypeId, Guid networkSystemTag, FdtList<IdReference> instanceIdReference)
        {

        }

        /// <summary>
        /// Is raised when the network data information has changed, e.g. some own parameters.
        /// </summary>
        protected virtual void OnNetworkDataInfoChanged(Guid busTypeId, Guid networkSystemTag, FdtList<IdReference> instanceIdReference)
        {

        }

        /// <summary>
        /// Is raised when the device data information has changed.
        /// </summary>
        protected virtual void OnDeviceDataInfoChanged(Guid systemTag, FdtList<IdReference> instanceIdReference)
        {

        }

        /// <summary>
        /// Is raised when the instance data value has changed.
        /// </summary>
        protected virtual void OnInstanceDataValueChanged(Guid systemTag, FdtList<IdReference> instanceIdReference)
        {

        }

        /// <summary>
        /// Is raised when the instance data information has changed.
        /// </summary>
        protected virtual void OnInstanceDataInfoChanged(Guid systemTag, FdtList<IdReference> instanceIdReference)
        {

        }

        /// <summary>
        /// Is raised when the process data information has changed since there are new instances with new process data.
        /// </summary>
        protected virtual void OnProcessDataChanged(Guid busTypeId, Guid networkSystemTag, FdtList<IdReference> instanceIdReference)
        {

        }

        /// <summary>
        /// Is raised when the functions changed.
        /// </summary>
        protected virtual void OnFunctionsChanged(Guid systemTag, FunctionInfo functionInfo)
        {

        }

        /// <summary>
        /// Is raised when the channels changed.
        /// </summary>
        protected virtual void OnChannelsChanged(Guid systemTag, CommunicationChannelInfo channelInfo)
        {

        }
        #endregion

        #region Protected methods

        /// <summary>
        /// Creates a DTM instance.
        /// </summary>
        protected virtual IDtm LoadDtm()
        {
            // DeviceTypeInfo is expected to implement ITypeInfoProviderFdt2. The cast throws for
            // any other type.
            var deviceTypeInfo = (ITypeInfoProviderFdt2)DtmData.DeviceTypeInfo;

            // Check whether DTM is available
            ValidateDtmIsInstalled();

            // Create the DTM instance extracted from the given assembly
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineLoadDtmCreatingDtmObject, deviceTypeInfo.DtmRef.AssemblyInfo.Name, deviceTypeInfo.DtmRef.AssemblyInfo.Path, deviceTypeInfo.DtmRef.ClassName);
            LogEvent(LogEventTypeEnum.Info, message);

            var dtmObjectLoadingInfo = new DtmObjectLoadingInfo
            {
                DtmTypeId = deviceTypeInfo.DtmTypeId,
                DtmRootPath = deviceTypeInfo.DtmRootPath,
                DtmObjectRef = deviceTypeInfo.DtmRef,
                DtmSystemTag = new Guid(DtmId)
            };
            // DtmSystemTag comes from DtmId, so DtmId must be a valid Guid string or the Guid
            // constructor above throws.
            var dtm = IocContainer.Resolve<Fdt.ClrExtension.IObjectLoader>(true).CreateDtmProxy(dtmObjectLoadingInfo);

            // Copy temporary information.
            _dtmRootPath = dtmObjectLoadingInfo.DtmRootPath;
            // The root path is read back from the loading info after the proxy is created, because
            // StateFromCreatedToInitialized passes _dtmRootPath to IDtm.Init.
            return dtm;
        }

        /// <summary>
        /// Performs the state transition from <see cref="Fdt2DtmState.Initial"/> to
        /// <see cref="Fdt2DtmState.Created"/> by instantiating the DTM editor.
        /// </summary>
        protected void StateFromInitialToCreated()
        {
            try
            {
                // When the calling thread has no access to the synchronization context, it takes
                // over the user's UI culture before the DTM is loaded on it.
                var contextAspect = IocContainer.Resolve<ISynchronizationContext>(false);
                if (contextAspect != null && !contextAspect.HasAccess)
                {
                    var baseAspects = IocContainer.Resolve<IBaseAspects>(false);
                    if (baseAspects != null)
                        Thread.CurrentThread.CurrentUICulture = baseAspects.UserInformation.Culture;
                }

                // Create the DTM instance extracted from the given directory
                SetDtm(LoadDtm());

                // Apply trace setting
                var traceLevel = Settings.GetSetting(SettingKeys.TraceLevel, 0);
                // The stored setting is an integer and is cast directly to TraceEventType. The
                // default is 0.
                Dtm.TraceLevel = (TraceEventType)traceLevel;
            }
            catch (DTMNotInstalledException)
            {
                LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateFromInitialToCreatedDtmNotInstalled);
                // This is rethrown unchanged so callers can tell a missing installation apart from
                // other load failures, which are wrapped in DTMStartException.
                throw;
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateFromInitialToCreatedFailedToLoadDtm);
                throw new DTMStartException(this, DtmId, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateFromInitialToCreatedFailed, ex);
            }

            try
            {
                // If the handlers cannot be attached, the freshly loaded DTM is disposed.
                // ShutdownDtm is used instead of ShutdownDtmAfterError, so the state stays Initial
                // and is never set to Disposed.
                ConnectToEditorEventHandler(true);
            }
            catch (Exception ex)
            {
                ShutdownDtm();
                throw new DTMStartException(this, DtmId, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateFromCreatedToInitializedFailed, ex);
            }

            // State transition
            ChangeDtmState(Fdt2DtmState.Created);
        }

        /// <summary>
        /// Performs the state transition from <see cref="Fdt2DtmState.Created"/> to
        /// <see cref="Fdt2DtmState.Initialized"/> by initializing the DTM instance.
        /// </summary>
        protected void StateFromCreatedToInitialized(IFrame frame)
        {
            try
            {
                var dtmDescriptor = (ITypeInfoProviderFdt2)DtmData.DeviceTypeInfo;
                var userInfo = InternalFactoryFdt2.CreateFdtUserInfo(UserInformation, ((IDtmRuntimeProject)IocContainer.Resolve<IDtmRuntimeProject>(true)).ProjectName);
                Dtm.Init(_dtmRootPath, dtmDescriptor.DtmInitData, SystemTag, userInfo, frame);
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateFromCreatedToInitializedTheDtmThrewAnExceptionDuringCallOfIDtmInit);
                // After a failed Init, the DTM is torn down and the state ends as Disposed before
                // the exception is raised.
                ShutdownDtmAfterError();
                throw new DTMStartException(this, DtmId, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateFromCreatedToInitializedFailed, ex);
            }

            // State transition
            ChangeDtmState(Fdt2DtmState.Initialized);
        }

        /// <summary>
        /// Performs the state transition from <see cref="Fdt2DtmState.Initialized"/> to
        /// <see cref="Fdt2DtmState.Running"/> by creating a new instance or starting 
        /// communication with an existing instance.
        /// </summary>
        protected void StateFromInitializedToRunning(bool isNew, bool removedInstance, Dictionary<Fdt.Frame.TopologyNode, Fdt.Frame.TopologyNode> changedInstances)
        {
            // As first step we need to inform the DTM about persistent data
            try
            {
                var persistentData = DataMapper.Adapt<IDataset>(DtmData.PersistentData);
                // A new instance goes through an asynchronous configuration. OnLoadDeviceDtmAsync
                // later runs the DTM and moves the state to ImportComplete. An existing instance
                // is loaded synchronously below.
                if (isNew)
                {
                    // Get type info
                    var typeInfo = ((ITypeInfoProviderFdt2)DtmData.DeviceTypeInfo).Fdt2TypeInfo;

                    // Create a new instance        
                    LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmInitData);
                    Dtm.InitData(typeInfo.Id, persistentData); // set type id and data

                    // Set protocol settings
                    ChangeDtmState(Fdt2DtmState.FinishingImport);

                    // Perform configuration
                    LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmBeginConfiguration);
                    // FinishingImport must be set before BeginConfiguration, because the callback
                    // may complete on another thread and set ImportComplete.
                    Dtm.BeginConfiguration(null, OnLoadDeviceDtmAsync, null);
                }
                else
                {
                    // Import occurred
                    FdtList<ChangedTopologyNodes> nodes = null;
                    var isImportButNotStarted = DtmData.ImportedButNotStarted;

                    // Changed topology nodes are only collected after a removal or a
                    // not-yet-started import. A plain load passes null.
                    if (removedInstance || isImportButNotStarted)
                    {
                        // Project import occurred, and DTM running was started.
                        // Or The DTM project is migrated, so that DTM ID might be changed.
                        LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmLoadData2);

                        if (changedInstances != null && changedInstances.Count > 0)
                        {
                            nodes = new FdtList<ChangedTopologyNodes>();
                            foreach (var entry in changedInstances)
                            {
                                var changed = new ChangedTopologyNodes(entry.Key, entry.Value);
                                nodes.Add(changed);
                            }
                            nodes = Fdt2DatatypeHelper.GetValidList(nodes);
                        }
                    }
                    else
                    {
                        // Load DTM state
                        LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmLoadData);
                    }

                    // Migration takes precedence over the import flag. The migrated load uses the
                    // overload with the device type ID and then clears the migration state.
                    if (DtmData.MigrationInfo == MigrationInfo.IsMigrated)
                    {
                        // Only if DTM was migrated and DTM ID was changed
                        Dtm.LoadData(DtmDeviceTypeInfo.ID, persistentData);
                        DtmData.ResetMigrationState();
                    }
                    else if (isImportButNotStarted)
                    {
                        // A pending import is loaded as if instances had been removed, and then
                        // the flag is cleared so the next start performs a plain load.
                        Dtm.LoadData(persistentData, true, nodes);
                        DtmData.ImportedButNotStarted = false;
                    }
                    else
                        Dtm.LoadData(persistentData, removedInstance, nodes);

                    // The running event handlers are attached before ImportComplete is raised, so
                    // DTM events triggered by listeners of that state change are not missed.
                    ConnectToDtmRunningEventHandler(true);

                    // State transition
                    ChangeDtmState(Fdt2DtmState.ImportComplete);

                    // The bus address is only queried for DTMs that are not of the DeviceType
                    // category. This must follow the ImportComplete transition, because
                    // InitializeBusAddressAfterLoad returns early in any other state.
                    if (DtmDeviceTypeInfo.DTMType != Fdt.Dtm.DtmCategory.DeviceType)
                    {
                        InitializeBusAddressAfterLoad();
                    }
                }
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateFromInitializedToRunningAnExceptionOccuredWhileDtmWasBroughtToRunningState, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
                // The lifetime callback is told the start failed before the DTM is torn down and
                // the state becomes Disposed.
                _lifeTimeCallback.OnContainerStarted((IDtmContainer)this, false);
                ShutdownDtmAfterError();
                throw new DTMStartException(this, DtmId, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateFromInitializedToRunningFailed, ex);
            }
        }

        /// <summary>
        /// Performs the state transition from any state except <see cref="Fdt2DtmState.Initial"/>,
        /// <see cref="Fdt2DtmState.ReleasePending"/>,<see cref="Fdt2DtmState.ReleasePendingFailed"/> and
        /// <see cref="Fdt2DtmState.Disposed"/>. 
        /// This is done by releasing the resources of the DTM instance.
        /// </summary>
        protected void StateXxxToReleasing()
        {
            // The value captured here is only reported when a transition happens. It is
            // overwritten inside the lock with the state after ReleasePending.
            DTMStateEnum oldState = DTMState;
            bool stateChanges = false;
            try
            {
                // Synchronized operation
                lock (_operationMutex)
                {
                    // A release is only started once. Repeated calls while releasing or after
                    // disposal do nothing.
                    if (Fdt2DtmState != Fdt2DtmState.Initial && Fdt2DtmState != Fdt2DtmState.ReleasePending && Fdt2DtmState != Fdt2DtmState.ReleasePendingFailed && Fdt2DtmState != Fdt2DtmState.Disposed)
                    {
                        LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmBeginRelease);
                        // The running handlers are detached before BeginRelease, so no data change
                        // events arrive during the release.
                        ConnectToDtmRunningEventHandler(false);
                        Dtm.BeginRelease(true, null, OnBeginRelease, null);

                        // Update state and fire event
                        SetDtmState(Fdt2DtmState.ReleasePending);
                        oldState = DTMState;
                        stateChanges = true;
                    }
                }
                // The state event is raised outside the mutex, as in ChangeDtmState.
                if (stateChanges)
                    OnDtmStateChanged(oldState);
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateXXXToReleasingTheDtmThrewAnExceptionDuringBeginReleaseCall, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
                // Any failure while starting the release forces the DTM down and into Disposed.
                ShutdownDtmAfterError();
            }
        }

        /// <summary>
        /// Performs the state transition from <see cref="Fdt2DtmState.Running"/> to
        /// <see cref="Fdt2DtmState.CommunicationAllowed"/> by enabling communication.
        /// </summary>
        protected void StateRunningToCommunicationAllowed(ICommunicationChannelProxy communicationChannel, ConnectMode connectMode)
        {
            try
            {

                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmEnableCommunictaion, connectMode);
                LogEvent(LogEventTypeEnum.Debug, message);

                // Save communication channel as it is needed while we are in the state CommunicationAllowed
                _communicationChannelProxy = communicationChannel;

                // Enable communication
                Dtm.EnableCommunication(communicationChannel, connectMode);

                // State transition
                ChangeDtmState(Fdt2DtmState.CommunicationAllowed);
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateRunningToCommunicationAllowedDtmThrewExceptionDuringEnableCommunicationCall, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
                // On failure the state is not changed, so the container stays in Running.
                throw new DTMOnlineRequestException(this, DtmId, message, ex);
            }
        }

        /// <summary>
        /// Performs the state transition from <see cref="Fdt2DtmState.CommunicationAllowed"/> to
        /// <see cref="Fdt2DtmState.Running"/> by disabling communication.
        /// </summary>
        /// <param name="wait">if set to <c>true</c> [wait].</param>
        protected void StateCommunicationAllowedToRunning(bool wait)
        {
            try
            {
                DTMStateEnum oldState;
                lock (_operationMutex)
                {
                    // Only execute DTM disable communication if there's currently an online session
                    if (Fdt2DtmState != Fdt2DtmState.CommunicationAllowed && Fdt2DtmState != Fdt2DtmState.CommunicationStopPending)
                        return;

                    var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmBeginStopCommunication, wait);
                    LogEvent(LogEventTypeEnum.Debug, message);

                    // Notify that this object is busy now
                    OnDtmProgressOperationStarted();

                    // Execute asynchronous operation
                    Dtm.BeginStopCommunication(
                        (progressInfo, state) =>
                        {
                            // Redirect this event to connected listeners
                            Events.OnDtmProgress(this, DtmId, progressInfo.PercentComplete, progressInfo.Message, false);
                        },
                        OnStopCommunication,
                        wait);


                    // State transition
                    SetDtmState(Fdt2DtmState.CommunicationStopPending);
                    oldState = DTMState;
                }

                OnDtmStateChanged(oldState);
            }
            catch (Exception ex)
            {
                // Notify that this object is no longer busy
                OnDtmProgressOperationStopped();

                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStateCommunicationAllowedToRunningDtmThrewExceptionDuringBeginStopCommunicationCall, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
                // When the caller waits, a failure to start stopping is only logged and not
                // thrown.
                if (!wait)
                    throw new DTMOfflineRequestException(this, DtmId, message, ex);
            }
        }

        /// <summary>
        /// Checks whether state is at least <see cref="Fdt2DtmState.Configuring"/>.
        /// </summary>
        protected void CheckConfiguringState()
        {
            var state = Fdt2DtmState;
            // The accepted states are FinishingImport, ImportComplete, CommunicationAllowed and
            // CommunicationStopPending. Created and Initialized fail this check.
            if (!(state == Fdt2DtmState.FinishingImport || state == Fdt2DtmState.ImportComplete || state == Fdt2DtmState.CommunicationAllowed || state == Fdt2DtmState.CommunicationStopPending))
                throw new Fdt2RuntimeException(DtmRuntimeFdt2Resources.Fdt2RuntimeExceptionDtmIsNotAtLeastInConfiguringState);
        }
        /// <summary>
        /// Shuts the DTM down.
        /// </summary>
        protected void ShutdownDtmAfterError()
        {
            try
            {
                // A failure to detach handlers is ignored so the DTM is still disposed and the
                // state still reaches Disposed.
                ConnectToEditorEventHandler(false);
            }
            catch { }

            ShutdownDtm();

            ChangeDtmState(Fdt2DtmState.Disposed);
        }

        /// <summary>
        /// Determines whether this instance of DTM is active according to the specified identifier.
        /// </summary>
        /// <param name="dtmId">The DTM identifier.</param>
        /// <returns><c>true</c> if DTM is active; otherwise, <c>false</c>.</returns>
        protected bool IsDtmActive(string dtmId)
        {
            // The identifier is converted from its string form to a Guid before the lifetime
            // callback is asked.
            return _lifeTimeCallback.IsDtmActive(GuidConverter.StringToGuid(dtmId));
        }

        /// <summary>
        /// Logs the event.
        /// </summary>
        /// <param name="type">The logging event type.</param>
        /// <param name="message">The message to log.</param>
        /// <param name="data">The data container in general the exception.</param>
        protected void LogEvent(LogEventTypeEnum type, string message, params object[] data)
        {
            // Without a logging aspect, messages are dropped silently.
            if (EventLoggingAspect == null)
                return; // Nothing to do - no logger componenent is available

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
        /// Raised when Protocols are available and changed
        /// </summary>
        /// <param name="busProtocols">The bus protocols.</param>
        protected override void OnActiveProtocolsChanged(IReadOnlyCollection<BusProtocol> busProtocols)
        {
            Events.OnDtmChanged(this, DtmId);
        }
        #endregion

        #region Asynchronous callback

        /// <summary>
        /// Raised when StopCommunication of DTM has finished asynchronously.
        /// </summary>
        private void OnStopCommunication(IAsyncResult asyncResult)
        {
            // Due to error during IDtm.IDtm.EndStopCommunication()? Then stay online!
            bool stayOnline = false;
            // The cast mirrors the bool passed to BeginStopCommunication in
            // StateCommunicationAllowedToRunning.
            var wait = (bool)asyncResult.AsyncState;
            try
            {
                LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmEndStopCommunication);
                Dtm.EndStopCommunication(asyncResult);
            }
            catch (Exception ex)
            {
                // A failed EndStopCommunication only keeps the session online when the caller did
                // not wait. A waiting caller still goes offline below.
                stayOnline = true;
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStopCommunicationCallbackDtmThrewExceptionDuringEndStopCommunicationCall, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
            }
            finally
            {
                // Notify that this object is no longer busy
                OnDtmProgressOperationStopped();
            }

            // Release channel instance
            if (_communicationChannelProxy is IDisposable)
                ((IDisposable)_communicationChannelProxy).Dispose();

            _communicationChannelProxy = null;

            // Any error occured while stopping communication? Then stay online!
            if (stayOnline && !wait)
            {
                // The state returns to CommunicationAllowed after the channel has already been
                // released above.
                ChangeDtmState(Fdt2DtmState.CommunicationAllowed);
                return;
            }
            try
            {
                LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmDisableCommunication);
                // Errors from DisableCommunication are logged only. The state still moves to
                // Running.
                Dtm.DisableCommunication();
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineStopCommunicationCallbackDtmThrewExceptionDuringDisableCommunicationCall, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
            }
            // State transition
            ChangeDtmState(Fdt2DtmState.Running);
        }

        /// <summary>
        /// Raised when Release of DTM has finished asynchronously.
        /// </summary>
        private void OnBeginRelease(IAsyncResult asyncResult)
        {
            try
            {
                LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmEndRelease);
                Dtm.EndRelease(asyncResult);
                OnEndReleaseSucceeded();
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineReleaseCallbackDtmThrewExceptionDuringEndReleaseCall, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
                ShutdownDtmAfterError();
            }
        }

        /// <summary>
        /// Initiates an asynchronous call for downloading the configuration.
        /// Use EndConfiguration to wait for an end a configuration operation.
        /// </summary>
        private void OnLoadDeviceDtmAsync(IAsyncResult asyncResult)
        {
            try
            {
                LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmEndConfiguration);
                Dtm.EndConfiguration(asyncResult);
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineConfigurationCallbackDtmThrewExceptionDuringEndConfigurationCall, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
                // Any configuration failure ends in Disposed, and ImportComplete is never reached.
                ShutdownDtmAfterError();
                return;
            }
            //Afterwards, carry out the default DTM protocols
            try
            {
                LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtInfoCallingIDtmRun);
                Dtm.Run();
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2DtmStateMachineConfigurationCallbackDtmThrewExceptionDuringRunCall, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
                ShutdownDtmAfterError();
                return;
            }
            // Update stored bus address in DTM data
            var availableProtocols = ((ITypeInfoProviderFdt2)DtmData.DeviceTypeInfo).RequiredProtocols;
            // Every required protocol is queried one by one. A protocol that throws is skipped,
            // and the store is flushed after each address that is found.
            foreach (var protocol in availableProtocols)
            {
                try
                {
                    var addressInfo = Dtm.NetworkData.GetAddressInfo(protocol.ProtocolId);
                    if (addressInfo != null)
                    {
                        DtmDataFdt2.SetFdt2BusAddress(protocol.ProtocolId, addressInfo);
                        ((IFlushable)(DtmData)).Flush();
                    }
                }
                catch 
                {
                    // NOP if this particiular protocol isn't available
                }
            }

            // The running handlers are attached before ImportComplete is raised, as in the
            // synchronous load path.
            ConnectToDtmRunningEventHandler(true);
            
            // State transition
            ChangeDtmState(Fdt2DtmState.ImportComplete);
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Releases the DTM resources after last successful release.
        /// </summary>
        private void OnEndReleaseSucceeded()
        {
            try
            {
                ConnectToEditorEventHandler(false);
            }
            catch { }
            ShutdownDtm();

            ChangeDtmState(Fdt2DtmState.Disposed);
        }

        /// <summary>
        /// Shuts the DTM down.
        /// </summary>
        private void ShutdownDtm()
        {
            IDisposable disposable;

            lock (_operationMutex)
            {
                // Clearing Dtm under the lock makes any later shutdown return here. Dispose itself
                // runs outside the lock so a slow DTM does not block other state changes.
                if (Dtm == null)
                    return;

                // Save
                disposable = Dtm as IDisposable;

                // Erase to prevent other threads until finished
                SetDtm(null);
            }

            // Clean-Up
            try
            {
                // Release DTM if supported
                disposable?.Dispose();
            }
            catch (Exception ex)
            {
                // Dispose failures are logged and not rethrown, so callers can still go on to set
                // Disposed.
                LogEvent(LogEventTypeEnum.Error, @"Exception occurred while releasing DTM instance: " + ex.GetType().Name + @"; " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Sends DTM state change event for external caller.
        /// </summary>
        /// <param name="oldState">The old container state.</param>
        private void OnDtmStateChanged(DTMStateEnum oldState)
        {
            Events?.OnDtmStateChanged(this, DtmId, oldState, null);
        }

        /// <summary>
        /// Changes the DTM state.
        /// </summary>
        /// <param name="newState">The new DTM state.</param>
        private void ChangeDtmState(Fdt2DtmState newState)
        {
            DTMStateEnum oldState;
            // The DTMState snapshot is taken under the same lock as the state write, so the event
            // reports a consistent value.
            lock (_operationMutex)
            {
                // Update state
                SetDtmState(newState);

                // Save state
                oldState = DTMState;
            }

            // Trigger event outside mutex, because OnStateChanged should not run inside the mutex.
            OnDtmStateChanged(oldState);
        }

        /// <summary>
        /// Evaluates the state of the DTM.
        /// </summary>
        /// <returns>
        /// The DTM state of the container.
        /// </returns>
        private DTMStateEnum EvaluateDTMState()
        {
            // Busy overrides every lifecycle state while the busy counter is above zero.
            if (IsBusy)
                return DTMStateEnum.Busy;

            switch (Fdt2DtmState)
            {
                case Fdt2DtmState.Initial:
                case Fdt2DtmState.ReleasePending:
                case Fdt2DtmState.ReleasePendingFailed:
                case Fdt2DtmState.Disposed:
                    return DTMStateEnum.NotInitialized;
                case Fdt2DtmState.Initialized:
                case Fdt2DtmState.Created:
                case Fdt2DtmState.FinishingImport:
                    return DTMStateEnum.Initialized;
                case Fdt2DtmState.ImportComplete:
                    return DTMStateEnum.ImportCompleted;
                case Fdt2DtmState.CommunicationAllowed:
                case Fdt2DtmState.CommunicationStopPending:
                    // Only the two online states look at OnlineState. In all other states, the
                    // value reported by the DTM is ignored.
                    return EvaluateOnlineState();
            }

            // We defined all cases, this code should not be reached ever. 
            throw new InvalidOperationException(DtmRuntimeFdt2Resources.InvalidOperationExceptionDtmStateCannotBeEvaluated);
        }

        /// <summary>
        /// Evaluates the state of the Online.
        /// </summary>
        /// <returns>
        /// The Online state of the container.
        /// </returns>
        private DTMStateEnum EvaluateOnlineState()
        {
            switch (OnlineState)
            {
                case OnlineState.NoCommunication:
                case OnlineState.CollisionAtStart:
                    return DTMStateEnum.CommunicationInterrupted;
                case OnlineState.CommunicationStopPending:
                    return DTMStateEnum.CommunicationStopPending;
                case OnlineState.CommunicationSessionRunning:
                case OnlineState.CommunicationSessionRunningLimited:
                    return DTMStateEnum.Online;
                case OnlineState.CommunicationError:
                    return DTMStateEnum.CommunicationError;
                case OnlineState.CommunicationSessionFinished:
                    return DTMStateEnum.Offline;
                default:
                    // We defined all cases, this code should not be reached ever. 
                    throw new InvalidOperationException(DtmRuntimeFdt2Resources.InvalidOperationExceptionDtmStateCannotBeEvaluated);
            }
        }

        /// <summary>
        /// Connects to event handler.
        /// </summary>
        /// <param name="connect">If <c>true</c> than connect to event handler otherwise disconnect</param>
        private void ConnectToEditorEventHandler(bool connect)
        {
            // Both attach and detach require a loaded DTM. After ShutdownDtm this throws, and the
            // callers that disconnect swallow it.
            var cachedDtm = Dtm;
            if (cachedDtm == null)
                throw new InvalidOperationException();
            try
            {
                if (connect)
                {
                    cachedDtm.ActiveTypeChanged += OnActiveTypeChanged;
                    cachedDtm.DeviceTypeCheckFinished += OnDeviceTypeCheckFinished;
                    cachedDtm.OnlineStateChanged += OnOnlineStateChanged;
                }
                else
                {
                    cachedDtm.ActiveTypeChanged -= OnActiveTypeChanged;
                    cachedDtm.DeviceTypeCheckFinished -= OnDeviceTypeCheckFinished;
                    cachedDtm.OnlineStateChanged -= OnOnlineStateChanged;
                }
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ExceptionOccuredWhileRegisteringDtmEventHandlers, ex);
                if (!connect)
                    message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ExceptionOccuredWhileUnregisteringDtmEventHandlers, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
                // Editor handler failures are rethrown so StateFromInitialToCreated can abort the
                // start. Running handler failures below are only logged.
                throw;
            }
        }

        /// <summary>
        /// Connects to DTM running event handler.
        /// </summary>
        /// <param name="connect">If <c>true</c> than connect to event handler otherwise disconnect</param>
        private void ConnectToDtmRunningEventHandler(bool connect)
        {
            var cachedDtm = Dtm;
            if (cachedDtm == null)
                throw new InvalidOperationException();
            try
            {
                // Each data section may be null for a given DTM, and handlers are only attached to
                // the sections that exist.
                var networkData = Dtm.NetworkData;
                var deviceData = Dtm.DeviceData;
                var instanceData = Dtm.InstanceData;
                var processData = Dtm.ProcessData;
                var functions = Dtm.Functions;
                var channels = cachedDtm.Channels;
               
                if (connect)
                {
                    if (networkData != null)
                    {
                        networkData.AddressInfoChanged += OnDtmNetworkDataAddressInfoChanged;
                        networkData.NetworkDataInfoChanged += OnDtmNetworkDataInfoChanged;
                    }
                    if (deviceData != null)
                        deviceData.DataInfoChanged += OnDtmDeviceDataInfoChanged;

                    if (instanceData != null)
                    {
                        instanceData.DataInfoChanged += OnDtmInstanceDataInfoChanged;
                        instanceData.DataValueChanged += OnDtmInstanceDataValueChanged;
                    }
                    if (processData != null)
                        processData.ProcessDataChanged += OnDtmProcessDataChanged;

                    if (functions != null)
                        functions.FunctionsChanged += OnDtmFunctionsChanged;
                    if (channels != null)
                        channels.ChannelsChanged += OnDtmChannelsChanged;
                }
                else
                {
                    if (networkData != null)
                    {
                        networkData.AddressInfoChanged -= OnDtmNetworkDataAddressInfoChanged;
                        networkData.NetworkDataInfoChanged -= OnDtmNetworkDataInfoChanged;
                    }
                    if (deviceData != null)
                        deviceData.DataInfoChanged -= OnDtmDeviceDataInfoChanged;

                    if (instanceData != null)
                    {

                        instanceData.DataInfoChanged -= OnDtmInstanceDataInfoChanged;
                        instanceData.DataValueChanged -= OnDtmInstanceDataValueChanged;
                    }
                    if (processData != null)
                        processData.ProcessDataChanged -= OnDtmProcessDataChanged;
                    if (functions != null)
                        functions.FunctionsChanged -= OnDtmFunctionsChanged;
                    if (channels != null)
                        channels.ChannelsChanged -= OnDtmChannelsChanged;
                }
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ExceptionOccuredWhileRegisteringDtmRunningEventHandlers, ex);
                if (!connect)
                    message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ExceptionOccuredWhileUnregisteringDtmRunningEventHandlers, ex);
                LogEvent(LogEventTypeEnum.Error, message, ex);
            }
        }

        /// <summary>
        /// Initializes the bus address.
        /// </summary>
        /// <returns></returns>
        public void InitializeBusAddressAfterLoad()
        {
            var state = Fdt2DtmState;
            // Only an imported or online DTM is asked for addresses. In all other states, this
            // method does nothing.
            if (state != Fdt2DtmState.ImportComplete && state != Fdt2DtmState.CommunicationAllowed)
                return;

            var transportContexts = Dtm.NetworkData;
            var protocolInfos = ActiveProtocols;
            // When no protocols are set yet, they are taken from the DTM and stored, so later
            // calls reuse them.
            if (protocolInfos == null || !protocolInfos.Any())
            {
                var list = transportContexts.ActiveProtocols;
                protocolInfos = list != null ? Fdt2DatatypeHelper.ToBusProtocolCollection(list) : null;

                if (protocolInfos != null)
                    ActiveProtocols = protocolInfos;
            }
            if (protocolInfos == null || !protocolInfos.Any())
                return;

            // If the first protocol already has a stored address, no protocol is queried. An
            // address on a later protocol alone does not prevent the query.
            if (DtmDataFdt2.GetFdt2BusAddress(protocolInfos.First().ProtocolId) != null)
                return;

            LogEvent(LogEventTypeEnum.Info, @"Asking for bus address on all protocols ...");

            var addressInfoFound = false;
            foreach (var transportContext in protocolInfos)
            {
                var protocolId = transportContext.ProtocolId;
                AddressInfo addressInfo = null;
                try
                {
                    addressInfo = transportContexts.GetAddressInfo(protocolId);
                }
                catch (Fdt.FdtOperationFailedException ex)
                {
                    var exceptionMessage = string.Format(@"Failed to retrieve address info for protocol {0}", transportContext.ProtocolName);
                    LogEvent(LogEventTypeEnum.Error, exceptionMessage, ex);
                }
                if (addressInfo != null)
                {
                    DtmDataFdt2.SetFdt2BusAddress(protocolId, addressInfo);
                    addressInfoFound = true;
                }
            }
            // The change events are raised only when at least one address was stored.
            if (addressInfoFound)
            {
                Events.OnDtmChanged(this, DtmId);
                Events.OnDtmParameterChanged(this, DtmId);
            }
        }

        /// <summary>
        /// This returns the stored address for the bus type, or whatever the data store gives back
        /// when none has been stored.
        /// </summary>
        public AddressInfo GetAddressInfo(Guid busTypeId)
        {
            return DtmDataFdt2.GetFdt2BusAddress(busTypeId);
        }

        /// <summary>
        /// Raised when the DTM's online state is modified.
        /// <param name="busTypeId">Identifier of the bus type.</param> 
        /// <param name="onlineState">Receives the bus type's online state.</param>
        /// <param name="err">Receives a communication error, if raised during the communication processing.</param>
        /// </summary>
        private void OnOnlineStateChanged(Guid busTypeId, OnlineState onlineState, Fdt.Communication.CommunicationError err)
        {
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedDtmOnlineStateChanged, busTypeId, onlineState,
                err == null || err.ErrorDescriptor == null ? @"no error" : err.ErrorDescriptor);
            LogEvent(LogEventTypeEnum.Debug, message);

            DTMStateEnum oldState;

            // The online state is written and logged under the same lock as the DTM state, so
            // EvaluateDTMState sees a matching pair.
            lock (_operationMutex)
            {
                // Save
                SetOnlineState(onlineState);

                OnStateChanged(Fdt2DtmState, onlineState);

                // Save
                oldState = DTMState;
            }

            OnDtmStateChanged(oldState);
        }

        /// <summary>
        /// Is raised when the device type check is finished.
        /// </summary>
        private void OnDeviceTypeCheckFinished(Guid dtmTypeId, DeviceTypeCheckResult dtmTypeCheckResult)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedDtmDeviceTypeCheckFinished);
        }

        /// <summary>
        /// Is raised when the active type is used changed, e.g. from general to specific Type.
        /// </summary>
        private void OnActiveTypeChanged(Guid systemTag, TypeInfo newTypeInfo)
        {
            // A null type info is logged with the placeholder text instead of an ID.
            var typeId = newTypeInfo != null ? newTypeInfo.Id.ToString() : @"no error";
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedDtmActiveTypeChanged, typeId);
            // The new active type is wrapped with the current device type info as its base and
            // then stored in DtmData.
            var newActiveTypeInfo = ((IRuntimeFactoryFdt2)IocContainer.Resolve<IDtmRuntimeFactoryFdt2>(true)).CreateTypeInfoProvider(newTypeInfo, (ITypeInfoProviderFdt2)DtmData.DeviceTypeInfo);
            DtmData.UpdateActiveDeviceTypeInfo(newActiveTypeInfo);
            LogEvent(LogEventTypeEnum.Debug, message);
        }

        /// <summary>
        /// Is raised when the network data address information has changed, e.g. change in instances.
        /// </summary>
        private void OnDtmNetworkDataAddressInfoChanged(Guid busTypeId, Guid networkSystemTag, FdtList<IdReference> instanceIdReference)
        {
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedNetworkDataAddressInfoChanged,
                networkSystemTag);
            LogEvent(LogEventTypeEnum.Debug, message);
            OnNetworkDataAddressInfoChanged(busTypeId, networkSystemTag, instanceIdReference);
        }

        /// <summary>
        /// Is raised when the network data information has changed, e.g. some own parameters.
        /// </summary>
        private void OnDtmNetworkDataInfoChanged(Guid busTypeId, Guid networkSystemTag, FdtList<IdReference> instanceIdReference)
        {
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedNetworkDataInfoChanged,
            networkSystemTag);
            LogEvent(LogEventTypeEnum.Debug, message);
            OnNetworkDataInfoChanged(busTypeId, networkSystemTag, instanceIdReference);
        }

        /// <summary>
        /// Is raised when the device data information has changed.
        /// </summary>
        private void OnDtmDeviceDataInfoChanged(Guid systemTag, FdtList<IdReference> instanceIdReference)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedDeviceDataInfoChanged);
            OnDeviceDataInfoChanged(systemTag, instanceIdReference);
        }

        /// <summary>
        /// Is raised when the instance data value has changed.
        /// </summary>
        private void OnDtmInstanceDataValueChanged(Guid systemTag, FdtList<IdReference> instanceIdReference)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedInstanceDataValueChanged);
            OnInstanceDataValueChanged(systemTag, instanceIdReference);
        }

        /// <summary>
        /// Is raised when the instance data information has changed.
        /// </summary>
        private void OnDtmInstanceDataInfoChanged(Guid systemTag, FdtList<IdReference> instanceIdReference)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedInstanceDataInfoChanged);
            OnInstanceDataInfoChanged(systemTag, instanceIdReference);
        }

        /// <summary>
        /// Is raised when the process data information has changed, e.g. changed data direction.
        /// </summary>
        private void OnDtmProcessDataChanged(Guid busTypeId, Guid networkSystemTag, FdtList<IdReference> instanceIdReference)
        {
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedProcessDataChanged);
            LogEvent(LogEventTypeEnum.Debug, message);
            OnProcessDataChanged(busTypeId, networkSystemTag, instanceIdReference);
        }

        /// <summary>
        /// Is raised when the functions changed.
        /// </summary>
        private void OnDtmFunctionsChanged(Guid systemTag, FunctionInfo functionInfo)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedFunctionsChanged);
            OnFunctionsChanged(systemTag, functionInfo);
        }

        /// <summary>
        /// Is raised when the channels changed
        /// </summary>
        private void OnDtmChannelsChanged(Guid systemTag, CommunicationChannelInfo channelInfo)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.DtmStateMachineEventRaisedChannelsChanged);
            OnChannelsChanged(systemTag, channelInfo);
        }
        #endregion
    }
}
