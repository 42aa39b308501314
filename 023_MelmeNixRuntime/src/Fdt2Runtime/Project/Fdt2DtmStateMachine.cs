/*
 * Wraps one FDT2 DTM object and moves it through its lifecycle: load and wire events (Created),
 * Init (Initialized), then either a new configuration or a load of persisted data (Running), then
 * communication enable and stop, and finally release (Final). Derived code calls the protected
 * StateFrom… methods in that order, and each one stores the new state through the locked property
 * setter. The setter runs OnStateChanged, which logs the change and tells the lifetime callback
 * when the container starts, begins releasing or is released. The coarse DTMStateEnum reported to
 * listeners is worked out from the FDT2 state, the busy counter and the last online state the DTM
 * reported. It is raised through Events after the lock is released. Completion of configuration,
 * release and stop-communication arrives through asynchronous callbacks, which finish the
 * transition and set the next state themselves.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.ClrExtension;
using Fdt.FrameComponent.Utilities;
using Fdt.Frame;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Resources;

using GuidConverter = MelmeNix.Runtime.ComponentImplementation.Utilities.GuidConverter;

namespace MelmeNix.Runtime.Fdt2Runtime.Project
{
    /// <summary>
    /// A wrapper for the FDT2 DTM.
    /// Maintains the DTM state machine.
    /// </summary>
    internal abstract class Fdt2DtmStateMachine : DtmContainerBase
    {
        #region fields

        /// <summary>
        /// Guards every write of the FDT2 state and online state, the state checks in the
        /// transition methods, and the swap of the Dtm reference. Monitor locks are re-entrant, so
        /// the state setter can lock again while a caller already holds it.
        /// </summary>
        private readonly object _stateLock = new object();
        /// <summary>
        /// Receives container started, releasing and released notifications from OnStateChanged. It
        /// also answers IsDtmActive queries.
        /// </summary>
        protected readonly IDtmLifeTimeCallback _lifeTimeCallback;

        /// <summary>
        /// Nesting counter for busy requests. While it is above zero, DTMState reports busy
        /// whatever the FDT2 state is.
        /// </summary>
        private int _busyCount;
        /// <summary>
        /// Backing field for Fdt2DtmState. It is written only through the property setter, which
        /// holds _stateLock.
        /// </summary>
        private Fdt2DtmState _fdt2DtmState;
        /// <summary>
        /// Channel handed to EnableCommunication. It is kept until StopCommunicationCallback, which
        /// disposes it if it is disposable and then drops it.
        /// </summary>
        private ICommunicationChannelProxy _channelProxy;
        /// <summary>
        /// Root path read back from the loading info after LoadDtm creates the proxy.
        /// StateFromCreatedToInitialized passes it to IDtm.Init.
        /// </summary>
        private string _resolvedRootPath;

        #endregion

        #region constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt2DtmStateMachine"/> class.
        /// </summary>
        /// <param name="baseAspects">The current aspects.</param>
        /// <param name="lifeTimeCallback">The callback to communicate state changes to.</param>
        /// <param name="dtmData">The DTM data.</param>
        /// <param name="projectName">The name of the project.</param>
        protected Fdt2DtmStateMachine(BaseAspects baseAspects, IDtmLifeTimeCallback lifeTimeCallback, IDtmData dtmData,
                                      string projectName)
            : base(baseAspects)
        {
            // DtmData is required, because the installation check, loading and every transition
            // read the device type info from it.
            if (dtmData == null)
            {
                throw new ArgumentNullException("dtmData");
            }
            _lifeTimeCallback = lifeTimeCallback;
            // OnlineState is set before the first state assignment so that OnStateChanged already
            // sees Offline.
            OnlineState = OnlineState.Offline;
            DtmData = dtmData;
            // This goes through the setter, so OnStateChanged (virtual) runs here with Initial. A
            // derived override therefore runs before the derived constructor body, and before
            // ProjectName is assigned.
            Fdt2DtmState = Fdt2DtmState.Initial;
            ProjectName = projectName;
        }

        #endregion
        #region public properties

        /// <summary>
        /// Gets the current state of the FDT2 DTM.
        /// </summary>
        /// <remarks>This property is thread-safe.</remarks>
        public Fdt2DtmState Fdt2DtmState
        {
            get
            {
                // The read takes no lock. Callers that need a consistent check-and-act, such as
                // the transition methods, take _stateLock themselves.
                return _fdt2DtmState;
            }
            private set
            {
                lock (_stateLock)
                {
                    _fdt2DtmState = value;
                    // OnStateChanged runs inside the lock, so the logging and lifetime callbacks
                    // for a state change happen before any other thread can change the state
                    // again.
                    OnStateChanged(value, OnlineState);
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether this DTM is online state machine.
        /// </summary>
        /// <value><c>true</c> if online; otherwise, <c>false</c>.</value>
        /// <remarks>This is an MelmeNix.Runtime property and stands for the FDT2.0 Communication Established state.</remarks>
        public bool IsOnline
        {
            get
            {
                Fdt2DtmState currentState = Fdt2DtmState;
                // Stopping communication still counts as online until StopCommunicationCallback
                // moves the state back to Running.
                return currentState == Fdt2DtmState.CommunicationAllowed ||
                       currentState == Fdt2DtmState.StoppingCommunication;
            }
        }

        /// <summary>
        /// Gets the FDT2 online state.
        /// </summary>
        /// <value>The online state.</value>
        public OnlineState OnlineState { get; private set; }

        /// <summary>
        /// Gets a value indicating whether the DTM is busy.
        /// </summary>
        /// <value>
        /// <c>true</c> if the DTM is busy; otherwise, <c>false</c>.
        /// </value>
        public bool IsBusy
        {
            get
            {
                // The counter never goes below zero, so an unmatched "not busy" call leaves the
                // DTM not busy.
                return _busyCount > 0;
            }
        }

        /// <summary>
        /// Gets the FDT2 container object.
        /// </summary>
        public IDtm Dtm { get; private set; }

        /// <summary>
        /// Gets the FDT2 state of the DTM.
        /// </summary>
        public DTMStateEnum DTMState
        {
            // Computed on each read from the busy counter, the FDT2 state and OnlineState. Nothing
            // caches it.
            get { return GetDtmState(); }
        }

        /// <summary>
        /// Gets a value indicating whether this DTM is not installed.
        /// </summary>
        /// <value><c>true</c> if this DTM is not installed; otherwise, <c>false</c>.</value>
        public bool IsNotInstalled
        {
            get
            {
                // The cast assumes the device type info comes from the FDT2 provider. A null
                // DtmRef means there is no DTM object reference to load.
                var deviceTypeInfo = (Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo;
                return deviceTypeInfo.DtmRef == null;
            }
        }
        #endregion

        #region protected properties

        protected string ProjectName { get; private set; }
        #endregion

        #region internal methods

        internal void ValidateDtmIsInstalled()
        {
            // LoadDtm calls this before it touches DtmRef, so a missing installation surfaces as
            // DTMNotInstalledException and not as a null dereference.
            if (IsNotInstalled)
            {
                string message = string.Format(CultureInfo.InvariantCulture,
                    RuntimeFrameResources.DtmNotInstalledExceptionNoAssemblyInfo, DtmData.DeviceTypeInfo.Name);
                throw new DTMNotInstalledException(this, DtmId, message);
            }
        }
        /// <summary>
        /// Sets the DTM busy state.
        /// </summary>
        /// <param name="busy"><c>true</c> when the DTM is busy, <c>false</c> when the DTM is not busy.</param>
        internal void SetDtmBusyState(bool busy)
        {
            if (busy)
            {
                // Busy requests nest. For example, two true calls followed by one false call leave
                // the count at 1, and DTMState still reports busy.
                ++_busyCount;
            }
            else
            {
                // Extra "not busy" calls are ignored instead of driving the count negative.
                if (_busyCount > 0)
                {
                    --_busyCount;
                }
            }
            // Listeners are notified on every call, even when the count change does not alter the
            // derived state.
            DTMStateEnum newDtmState = DTMState;
            RaiseStateChangedEvent(newDtmState);
        }

        internal bool InitializeActiveProtocols()
        {
            // The lock keeps the state check and the DTM query together, so a concurrent release
            // cannot null Dtm between them.
            lock (_stateLock)
            {
                Fdt2DtmState currentState = Fdt2DtmState;
                if (currentState != Fdt2DtmState.Running && currentState != Fdt2DtmState.CommunicationAllowed)
                {
                    // Only allow query during DTM_RUNNING and COMMUNCATION_ALLOWED
                    return false;
                }
                // GetValidList normalizes the list returned by the DTM before it is stored in the
                // base-class ActiveProtocols.
                var activeProtocols = FdtDatatypeHelper.GetValidList(Dtm.NetworkData.ActiveProtocols);
                ActiveProtocols = activeProtocols;
                // Returns true only when the DTM produced a list. A false result means either a
                // wrong state or no data from the DTM.
                return activeProtocols != null;
            }
        }

        internal void SetActiveProtocolsToDtm(IEnumerable<BusCategory> activeProtocols)
        {
            lock (_stateLock)
            {
                Fdt2DtmState currentState = Fdt2DtmState;
                if (currentState != Fdt2DtmState.Running && currentState != Fdt2DtmState.CommunicationAllowed)
                {
                    // Only allow set during DTM_RUNNING and COMMUNCATION_ALLOWED
                    return;
                }
                // A null argument becomes an empty list, so the DTM is told that no protocols are
                // active instead of receiving null.
                var protocols = new FdtList<BusCategory>();
                if (activeProtocols != null)
                {
                    protocols.AddRange(activeProtocols);
                }
                try
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, "Setting INetworkData.ActiveProtocols");
                    // The cached ActiveProtocols is updated only after the DTM setter returns. If
                    // the DTM throws, the cache keeps its old value.
                    Dtm.NetworkData.ActiveProtocols = FdtDatatypeHelper.GetValidList(protocols);
                    ActiveProtocols = protocols;
                }
                catch (Exception e)
                {
                    // Exceptions from the DTM are logged and not rethrown, so callers get no
                    // signal that the setter failed.
                    LogEvent(LogEventTypeEnum.exception, string.Format(CultureInfo.InvariantCulture,
                        "The DTM has thrown an exception in the property setter for INetworkData.ActiveProtocols : {0}", e.Message));
                }
            }
        }
        #endregion

        #region DTM state change notifications

        /// <summary>
        /// Called when either the FDT2 DTM state is changed.
        /// </summary>
        protected virtual void OnStateChanged(Fdt2DtmState dtmState, OnlineState onlineState)
        {
            // The online state is added to the log text only for CommunicationAllowed, where it
            // decides the reported DTMStateEnum.
            string dtmStateInfo = (dtmState == Fdt2DtmState.CommunicationAllowed)
                                      ? string.Format(CultureInfo.InvariantCulture, "{0} [{1}]", dtmState, onlineState)
                                      : string.Format(CultureInfo.InvariantCulture, "{0}", dtmState);
            string message = string.Format(CultureInfo.InvariantCulture,
                RuntimeFrameResources.Fdt2DtmStateMachineOnStateChangedDTMStateHasChangedToX, dtmStateInfo);
            LogEvent(LogEventTypeEnum.fdtInfo, message);
            // Only Running, Releasing and Final reach the lifetime callback. The other states are
            // only logged.
            if (dtmState == Fdt2DtmState.Running)
            {
                // The true argument reports a successful start. StateFromInitializedToRunning
                // reports false when the start fails.
                _lifeTimeCallback.OnContainerStarted(this, true);
            }
            else if (dtmState == Fdt2DtmState.Releasing)
            {
                _lifeTimeCallback.OnContainerReleasing(this);
            }
            else if (dtmState == Fdt2DtmState.Final)
            {
                // Final is reached through ReleaseDtm or ShutdownDtmAfterError, after the DTM
                // reference has already been cleared.
                _lifeTimeCallback.OnContainerReleased(this, true);
            }
        }

        /// <summary>
        /// The On… hooks below are empty by default. The private Handle… methods call them after
        /// logging each DTM event, so derived classes override them to react.
        /// </summary>
        protected virtual void OnNetworkDataAddressInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses)
        {}

        protected virtual void OnNetworkDataInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {}

        protected virtual void OnDeviceDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedaccessbiledata)
        {}

        protected virtual void OnInstanceDataValueChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {}

        protected virtual void OnInstanceDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {}

        protected virtual void OnProcessDataChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedIoSignalInfos)
        {}

        protected virtual void OnFunctionsChanged(Guid dtmSystemTag, FunctionInfo functions)
        {}

        protected virtual void OnChannelsChanged(Guid dtmSystemTag, CommunicationChannelInfo communicationChannelInfo)
        {}

        #endregion

        #region FDT2 DTM state changes

        /*
         * ALL state change methods expect to be called with the DTM state lock held!
         */

        protected virtual IDtm LoadDtm()
        {
            // Per the block comment above, this runs with the state lock held.
            var deviceTypeInfo = (Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo;

            // FDT2 spec allows null DtmRef's but this runtime does not implement these semantics.
            ValidateDtmIsInstalled();

            string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineLoadDtmCreatingDtmObject,
                deviceTypeInfo.DtmRef.AssemblyInfo.Name, deviceTypeInfo.DtmRef.AssemblyInfo.Path, deviceTypeInfo.DtmRef.ClassName);
            LogEvent(LogEventTypeEnum.info, message);

            // The object loader comes from the IoC container. The DTM system tag is the
            // container's DtmId parsed as a Guid, so DtmId must be in Guid format.
            var objectLoader = IocContainer.Resolve<IObjectLoader>();
            var loadingInfo = new DtmObjectLoadingInfo
            {
                DtmTypeId = deviceTypeInfo.DtmTypeId,
                DtmRootPath = deviceTypeInfo.DtmRootPath,
                DtmObjectRef = deviceTypeInfo.DtmRef,
                DtmSystemTag = new Guid(base.DtmId)
            };

            var dtm = objectLoader.CreateDtmProxy(loadingInfo);
            // The root path is read from loadingInfo after CreateDtmProxy. Whatever value the
            // loader left there is what Init later receives.
            _resolvedRootPath = loadingInfo.DtmRootPath;
            return dtm;
        }

        protected void StateFromInitialToCreated()
        {
            try
            {
				// We need to change the CultureInfo with the Synchronization Context 
				var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
				// The UI culture of the current thread is switched to the user's culture only when
				// a synchronization context is registered and the current thread lacks access to
				// it.
				if ((synchronizationContext != null) && (!synchronizationContext.HasAccess))
				{
					var containerBaseAspects = IocContainer.Resolve<BaseAspects>();
					if (containerBaseAspects != null )
					{
						System.Threading.Thread.CurrentThread.CurrentUICulture = containerBaseAspects.UserInformation.Culture;
					}
				}
                Dtm = LoadDtm();
                // The trace level comes from the Fdt2TraceLevel app setting, defaults to 0, and is
                // cast straight to TraceEventType.
                var iTraceLevel = Settings.GetSetting(@"configuration/appSettings/settings/add[@key = ""Fdt2TraceLevel""]",0);
                Dtm.TraceLevel = (TraceEventType) iTraceLevel;
			}
            catch (DTMNotInstalledException)
            {
                //Just forward the Exception
                LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.Fdt2DtmStateMachineStateFromInitialToCreatedDtmNotInstalled);
                // A missing installation propagates unchanged so callers can tell it apart from
                // other start failures, which are wrapped below.
                throw;
			}
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.Fdt2DtmStateMachineStateFromInitialToCreatedFailedToLoadDtm);
                // Any other loading failure becomes DTMStartException with the original as inner
                // exception. Dtm may still be null here and the state stays Initial.
                throw new DTMStartException(this, DtmId, RuntimeFrameResources.Fdt2DtmStateMachineStateFromInitialToCreatedFailed, e);
            }
            try
            {
                // Handlers for active type, device type check and online state are attached before
                // the state leaves Initial, so no DTM event from later transitions is missed.
                ConnectDtmEvents(true);
            }
            catch (Exception e)
            {
                // If wiring fails, the loaded DTM is disposed and dropped. The state is not moved,
                // so it stays Initial.
                ClearDtmReference();
                throw new DTMStartException(this, DtmId, "State transition Initial => Created failed.", e);
            }
            // SafeUpdateFdt2DtmState sets the state under the lock and raises the derived-state
            // event after leaving it.
            SafeUpdateFdt2DtmState(Fdt2DtmState.Created);
        }

        protected void StateFromCreatedToInitialized(IFrame frame)
        {
            try
            {
                var deviceTypeInfo = (Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo;
                UserInfo userInfo = UserInformation.GetFdt2UserInfo(ProjectName);
                // SystemTag identifies this instance to the DTM. The user info is built per
                // project, so ProjectName must be set.
                Dtm.Init(_resolvedRootPath, deviceTypeInfo.DtmInitData, SystemTag, userInfo, frame);
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.Fdt2DtmStateMachineStateFromCreatedToInitializedTheDtmThrewAnExceptionDuringCallOfIDtmInit);
                // After a failed Init the DTM is unhooked, disposed and moved to Final before the
                // start exception is thrown.
                ShutdownDtmAfterError();
                throw new DTMStartException(this, DtmId, RuntimeFrameResources.Fdt2DtmStateMachineStateFromCreatedToInitializedFailed, e);
            }

            SafeUpdateFdt2DtmState(Fdt2DtmState.Initialized);
        }


	   /// <summary>
		/// Brings the state from initialized to running.
		/// </summary>
		/// <param name="initNew">If set to <c>true</c> [init new].</param>
		/// <param name="isCloned"> </param>
		/// <param name="childMapping">The mapping of the old to the new child topology nodes.</param>
	   protected void StateFromInitializedToRunning(bool initNew, bool isCloned, Dictionary<TopologyNode, TopologyNode> childMapping)
        {
            try
            {
                // initNew selects a fresh configuration from type data. Otherwise the DTM is
                // restored from the persisted data.
                if (initNew)
                {
                    var deviceTypeInfo = (Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo;
                    TypeInfo typeInfo = deviceTypeInfo.Fdt2TypeInfo;

                    LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmInitData);
                    Dtm.InitData(typeInfo.Id, DtmData.PersistentData);

                    // Configuring is entered before BeginConfiguration. Running is set later by
                    // ConfigurationCallback, not by this method.
                    SafeUpdateFdt2DtmState(Fdt2DtmState.Configuring);

                    LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmBeginConfiguration);
                    // The method returns while configuration is still running. The remaining steps
                    // happen in ConfigurationCallback on completion.
                    Dtm.BeginConfiguration(null, ConfigurationCallback, null);
                }
                else
                {
                    // Stays null unless the instance is cloned or imported and a non-empty child
                    // mapping exists. LoadData then receives null.
                    FdtList<ChangedTopologyNodes> changedTopologyNodes = null;
                    bool importedButNotStarted = DtmData.ImportedButNotStarted;
                    // Cloned and freshly imported instances may have new child topology nodes, so
                    // an old-to-new mapping is prepared for LoadData.
                    if (isCloned || importedButNotStarted)
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmLoadData2);

                        //Create the FdtList mapping IDtmData.ChildIdMap

                        if (childMapping != null && childMapping.Count > 0)
                        {
                            changedTopologyNodes = new FdtList<ChangedTopologyNodes>();
                            foreach (var child in childMapping)
                            {
                                var changedNode = new ChangedTopologyNodes(child.Key, child.Value);
                                changedTopologyNodes.Add(changedNode);
                            }
                            // For example, two mapped children give two ChangedTopologyNodes
                            // entries, each pairing the old node with its new node.
                            changedTopologyNodes = FdtDatatypeHelper.GetValidList(changedTopologyNodes);
                        }
                    }
                    else
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmLoadData);
                    }
                    // A type change takes precedence over import and clone. The data is loaded
                    // with the active type's ID, then the migration state is reset so the next
                    // start uses a plain load.
                    if (DtmData.MigrationInfo == MigrationInfo.TypeChanged)
                    {
                        // replace only when type is changed
                        Dtm.LoadData(DtmDeviceTypeInfo.ID, DtmData.PersistentData);
                        DtmData.ResetMigrationState();
                    }
                    else if (importedButNotStarted)
                    {
                        // An imported instance loads with the clone flag set to true. The import
                        // flag is then cleared so later starts take the ordinary path.
                        Dtm.LoadData(DtmData.PersistentData, true, changedTopologyNodes);
                        DtmData.ImportedButNotStarted = false;
                    }
                    else
                    {
                        Dtm.LoadData(DtmData.PersistentData, isCloned, changedTopologyNodes);
                    }

                    // Running events are attached here on the load path. On the new-configuration
                    // path ConfigurationCallback attaches them.
                    ConnectDtmRunningEvents(true);

                    // The bus address step runs after Running is set, because
                    // InitializeBusAddressAfterLoad returns at once outside Running or
                    // CommunicationAllowed.
                    SafeUpdateFdt2DtmState(Fdt2DtmState.Running);
                    //In an old Data.xml e.g. before CFG 3.0. we do not have initialized the bus address of current protocol.
					//Get the bus address from dtm and save it into the Dtm.Data.xml
                    if (DtmDeviceTypeInfo.DTMType != DtmCategory.COMPONENT)
                    {
                        // components do not have their own communication
                        InitializeBusAddressAfterLoad();
                    }
                }
            }
            catch (Exception exception)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineStateFromInitializedToRunningAnExceptionOccuredWhileDtmWasBroughtToRunningState, exception);
                LogEvent(LogEventTypeEnum.exception, message, exception);
                // Reports the failed start to the lifetime callback before the DTM is shut down
                // and the exception is wrapped.
                _lifeTimeCallback.OnContainerStarted(this, false);
                ShutdownDtmAfterError();
                throw new DTMStartException(this, DtmId, RuntimeFrameResources.Fdt2DtmStateMachineStateFromInitializedToRunningFailed, exception);
            }
        }

        protected void StateXxxToReleasing()
        {
            // This value is only a default. The event below is raised only when a release was
            // actually started.
            DTMStateEnum newDtmState = DTMState;
            bool stateChanged = false;
            try
            {
                lock (_stateLock)
                {
                    // Release is started only from an active state. Initial has no DTM yet, and
                    // the other three are already releasing or finished, so calling again is a
                    // no-op.
                    if (Fdt2DtmState != Fdt2DtmState.Initial &&
                        Fdt2DtmState != Fdt2DtmState.Releasing &&
                        Fdt2DtmState != Fdt2DtmState.Released &&
                        Fdt2DtmState != Fdt2DtmState.Final)
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmBeginRelease);
                        // Running event handlers are detached first. The basic handlers are
                        // removed in ReleaseDtm once EndRelease has completed.
                        ConnectDtmRunningEvents(false);

                        // Set before BeginRelease, because ReleaseCallback may set Final before
                        // this method returns.
                        Fdt2DtmState = Fdt2DtmState.Releasing;
                        // The true argument and the null state are passed straight to the DTM.
                        // Completion is handled in ReleaseCallback.
                        Dtm.BeginRelease(true, null, ReleaseCallback, null);
                        newDtmState = DTMState;
                        stateChanged = true;
                    }
                }
                // The state event is raised outside the lock, so listeners cannot block other
                // threads waiting on _stateLock.
                if (stateChanged)
                {
                    RaiseStateChangedEvent(newDtmState);
                }
            }
            catch (Exception e)
            {
                string message = string.Format(CultureInfo.InvariantCulture,
                    RuntimeFrameResources.Fdt2DtmStateMachineStateXXXToReleasingTheDtmThrewAnExceptionDuringBeginReleaseCall, e);
                LogEvent(LogEventTypeEnum.exception, message, e);
                // Errors are not rethrown. A DTM that fails to start releasing is forced to Final,
                // which still produces the released notification.
                ShutdownDtmAfterError();
            }
        }

        protected void StateRunningToCommunicationAllowed(ICommunicationChannelProxy channelProxy, ConnectMode connectMode)
        {
            try
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInfoCallingIDtmEnableCommunictaion, connectMode);
                LogEvent(LogEventTypeEnum.fdtInfo, message);
                // The proxy is stored before the call, so it is kept even when EnableCommunication
                // throws.
                _channelProxy = channelProxy;
                // No state check is made here. Callers must only invoke this in Running. On
                // failure the state stays unchanged.
                Dtm.EnableCommunication(channelProxy, connectMode);
                SafeUpdateFdt2DtmState(Fdt2DtmState.CommunicationAllowed);
            }
            catch (Exception exception)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineStateRunningToCommunicationAllowedDtmThrewExceptionDuringEnableCommunicationCall, exception);
                LogEvent(LogEventTypeEnum.exception, message, exception);
                // The DTM failure is surfaced as an online request exception that carries the
                // logged message.
                throw new DTMOnlineRequestException(this, DtmId, message, exception);
            }
        }

        protected void StateCommunicationAllowedToRunning(bool force)
        {
            try
            {
                DTMStateEnum newState;
                lock (_stateLock)
                {
                    // Any other state, including a stop that is already in progress, makes this a
                    // silent no-op.
                    if (Fdt2DtmState != Fdt2DtmState.CommunicationAllowed)
                    {
                        return;
                    }
                    string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInfoCallingIDtmBeginStopCommunication, force);
                    LogEvent(LogEventTypeEnum.fdtInfo, message);
                    // Progress reporting starts here. It is stopped by StopCommunicationCallback,
                    // or by the catch below if the begin call fails.
                    OnDtmProgressOperationStarted();
                    // Set before BeginStopCommunication, because the callback may set Running
                    // before this method returns.
                    Fdt2DtmState = Fdt2DtmState.StoppingCommunication;
                    try
                    {
                        Dtm.BeginStopCommunication(StopCommunicationProgress, StopCommunicationCallback,
                                                   force);
                    }
                    catch
                    {
                        // A synchronous failure of the begin call restores CommunicationAllowed,
                        // because no callback will come to finish the transition.
                        Fdt2DtmState = Fdt2DtmState.CommunicationAllowed;
                        throw;
                    }
                    newState = DTMState;
                }
                // Raised outside the lock, as with the other transitions.
                RaiseStateChangedEvent(newState);
            }
            catch (Exception exception)
            {
                // Progress started above has to be closed here, because no callback will stop it
                // after a synchronous failure.
                OnDtmProgressOperationStopped();
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineStateCommunicationAllowedToRunningDtmThrewExceptionDuringBeginStopCommunicationCall, exception);
                LogEvent(LogEventTypeEnum.exception, message, exception);
                // With force set, the failure is only logged and the caller proceeds as if the
                // stop had been requested.
                if (!force)
                {
                    throw new DTMOfflineRequestException(this, DtmId, message, exception);
                }
            }
        }

        #endregion

        #region private methods

        protected void CheckConfiguringState()
        {
            Fdt2DtmState state = Fdt2DtmState;
            // Configuring is accepted, so data access is possible while the DTM is still being
            // configured, before it is Running.
            if (state != Fdt2DtmState.Configuring &&
                state != Fdt2DtmState.Running &&
                state != Fdt2DtmState.CommunicationAllowed &&
                state != Fdt2DtmState.StoppingCommunication)
            {
                throw new Fdt2RuntimeException(RuntimeFrameResources.Fdt2RuntimeExceptionDtmIsNotAtLeastInConfiguringState);
            }
        }

        protected void ShutdownDtmAfterError()
        {
            try
            {
                // Unhooking errors are ignored, including the InvalidOperationException raised
                // when Dtm is already null, so shutdown always reaches Final.
                ConnectDtmEvents(false);
            }
            catch
            {}
            ClearDtmReference();
            // Final triggers OnContainerReleased through OnStateChanged.
            SafeUpdateFdt2DtmState(Fdt2DtmState.Final);
        }

        protected bool IsDtmActive(string dtmId)
        {
            // Lifetime tracking is keyed by Guid, so the string ID is converted first.
            return _lifeTimeCallback.IsDtmActive(GuidConverter.StringToGuid(dtmId));
        }

        protected override void OnActiveProtocolsChanged(IEnumerable<BusCategory> activeProtocols)
        {
            // Any change of the active protocol list is reported to the frame as a change of this
            // DTM.
            Events.OnDtmChanged(this, DtmId);
        }
        #region private callbacks

        private void StopCommunicationCallback(IAsyncResult ar)
        {
            bool commError = false;
            // AsyncState carries the force flag that StateCommunicationAllowedToRunning passed to
            // BeginStopCommunication.
            bool stopCommunication = (bool)ar.AsyncState;
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmEndStopCommunication);
                Dtm.EndStopCommunication(ar);
            }
            catch (Exception exception)
            {
                commError = true;
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineStopCommunicationCallbackDtmThrewExceptionDuringEndStopCommunicationCall, exception);
                LogEvent(LogEventTypeEnum.exception, message, exception);
                // DTM remains communicating on error
            }
            finally
            {
                OnDtmProgressOperationStopped();
            }
            // The channel is disposed and released whether the stop succeeded or not.
            if (_channelProxy is IDisposable)
            {
                ((IDisposable)_channelProxy).Dispose();
            }
            _channelProxy = null;

            // A failed non-forced stop leaves the DTM communicating, so the state returns to
            // CommunicationAllowed. A forced stop goes on to disable communication anyway.
            if (commError && !stopCommunication)
            {
                SafeUpdateFdt2DtmState(Fdt2DtmState.CommunicationAllowed);
                return;
            }
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmDisableCommunication);
                // A DisableCommunication failure is only logged. The state still moves to Running.
                Dtm.DisableCommunication();
            }
            catch (Exception exception)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineStopCommunicationCallbackDtmThrewExceptionDuringDisableCommunicationCall, exception);
                LogEvent(LogEventTypeEnum.exception, message, exception);
            }
            // Running raises OnContainerStarted(true) again through OnStateChanged.
            SafeUpdateFdt2DtmState(Fdt2DtmState.Running);
        }

        private void StopCommunicationProgress(ProgressInfo progressInfo, object asyncState)
        {
            /*
             * Progress returns a int value between 0 and 100 during "stop communication" progress in the
             * DTM.
             */
            Events.OnDtmProgress(this, DtmId, progressInfo.PercentComplete, progressInfo.Message, false);
        }

        private void ReleaseCallback(IAsyncResult asyncResult)
        {
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmEndRelease);
                // EndRelease completes the release begun in StateXxxToReleasing. ReleaseDtm then
                // unhooks events, disposes the DTM and sets Final.
                Dtm.EndRelease(asyncResult);
                ReleaseDtm();
            }
            catch (Exception e)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineReleaseCallbackDtmThrewExceptionDuringEndReleaseCall, e);
                LogEvent(LogEventTypeEnum.exception, message, e);
                // Any failure still ends in Final, so the release always completes from the
                // frame's point of view.
                ShutdownDtmAfterError();
            }
        }

        private void ConfigurationCallback(IAsyncResult asyncResult)
        {
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmEndConfiguration);
                // A configuration failure shuts the DTM down and stops here, so Running is never
                // reached.
                Dtm.EndConfiguration(asyncResult);
            }
            catch (Exception exception)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineConfigurationCallbackDtmThrewExceptionDuringEndConfigurationCall, exception);
                LogEvent(LogEventTypeEnum.exception, message, exception);
                ShutdownDtmAfterError();
                return;
            }
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.FdtInfoCallingIDtmRun);
                // Run is called only after configuration has ended successfully. If it fails, the
                // DTM is shut down the same way.
                Dtm.Run();
            }
            catch (Exception exception)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmStateMachineConfigurationCallbackDtmThrewExceptionDuringRunCall, exception);
                LogEvent(LogEventTypeEnum.exception, message, exception);
                ShutdownDtmAfterError();
                return;
            }
            Fdt2TypeInfoProvider deviceTypeInfo = (Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo;
            // Each required protocol's address is read from the DTM, stored and flushed at once. A
            // failure for one protocol is ignored so the others are still recorded.
            foreach (BusCategory protocol in deviceTypeInfo.RequiredProtocols)
            {
                try
                {
                    AddressInfo addressInfo = Dtm.NetworkData.GetAddressInfo(protocol.ProtocolId);
                    if (addressInfo != null)
                    {
                        DtmData.SetFdt2BusAddress(protocol.ProtocolId, addressInfo);
                        // Flushing after each address persists it even if a later protocol or step
                        // fails.
                        DtmData.Flush();
                    }
                }
                catch
                {}
            }

            // Running events are attached only after Run succeeds, matching the load path in
            // StateFromInitializedToRunning.
            ConnectDtmRunningEvents(true);

            SafeUpdateFdt2DtmState(Fdt2DtmState.Running);
        }

        private void ReleaseDtm()
        {
            try
            {
                ConnectDtmEvents(false);
            }
            catch
            {}
            ClearDtmReference();
            SafeUpdateFdt2DtmState(Fdt2DtmState.Final);
        }

        private void ClearDtmReference()
        {
            IDisposable dtmToDispose;
            lock (_stateLock)
            {
                // A second call finds Dtm already null and returns, so clearing is idempotent.
                if (Dtm == null)
                {
                    return;
                }
                // The reference is swapped to null under the lock and disposed outside it, so
                // Dispose cannot deadlock against threads waiting on the state lock.
                dtmToDispose = (Dtm as IDisposable);
                Dtm = null;
            }
            if (dtmToDispose != null)
            {
                // Only DTM objects that implement IDisposable are disposed. Others are simply
                // dropped.
                dtmToDispose.Dispose();
            }
        }
        #endregion
        #region private methods

        private void RaiseStateChangedEvent(DTMStateEnum newDtmState)
        {
            // Events may be null, in which case no listener is notified.
            if (Events != null)
            {
                Events.OnDtmStateChanged(this, DtmId, newDtmState, null);
            }
        }

        private void SafeUpdateFdt2DtmState(Fdt2DtmState fdt2DtmState)
        {
            DTMStateEnum newDtmState;
            // The new state and the derived DTMStateEnum are captured together, so the event
            // reports the state that was just set.
            lock (_stateLock)
            {
                Fdt2DtmState = fdt2DtmState;
                newDtmState = DTMState;
            }
            // Raised after the lock is released, as in every other state-changing method.
            RaiseStateChangedEvent(newDtmState);
        }

        private DTMStateEnum GetDtmState()
        {
            // Busy overrides everything. For example, busy count 1 in CommunicationAllowed reports
            // busy, not online.
            if (IsBusy)
            {
                return DTMStateEnum.busy;
            }
            // Any other FDT2 state value falls through to InvalidOperationException.
            switch (Fdt2DtmState)
            {
                case Fdt2DtmState.Initial:
                case Fdt2DtmState.Releasing:
                case Fdt2DtmState.Released:
                case Fdt2DtmState.Final:
                    // Before creation and from the start of release onward, the DTM counts as
                    // destroyed.
                    return DTMStateEnum.destroyed;
                case Fdt2DtmState.Created:
                case Fdt2DtmState.Initialized:
                case Fdt2DtmState.Configuring:
                case Fdt2DtmState.Running:
                    return DTMStateEnum.running;
                case Fdt2DtmState.CommunicationAllowed:
                case Fdt2DtmState.StoppingCommunication:
                    return GetDtmStateWhileOnline();
            }
            throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionDtmStateCannotBeEvaluated);
        }

        private DTMStateEnum GetDtmStateWhileOnline()
        {
            // Only reached in CommunicationAllowed or StoppingCommunication. For example,
            // OnlineState Online gives online and GoingOffline gives goingOffline.
            switch (OnlineState)
            {
                case OnlineState.Offline:
                case OnlineState.CommError:
                    // Both offline and a communication error map to communicationSet, meaning
                    // communication is enabled but there is no live connection.
                    return DTMStateEnum.communicationSet;
                case OnlineState.Disturbed:
                    return DTMStateEnum.communicationDisturbed;
                case OnlineState.GoingOnline:
                case OnlineState.DeviceIdentificationBusy:
                    return DTMStateEnum.goingOnline;
                case OnlineState.Online:
                    return DTMStateEnum.online;
                case OnlineState.GoingOffline:
                    return DTMStateEnum.goingOffline;
            }
            throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionDtmStateCannotBeEvaluated);
        }

        private void ConnectDtmEvents(bool connect)
        {
            IDtm dtm = Dtm;
            if (dtm == null)
            {
                // Callers must have a loaded DTM. ShutdownDtmAfterError and ReleaseDtm swallow
                // this when the reference is already gone.
                throw new InvalidOperationException();
            }
            try
            {
                if (connect)
                {
                    dtm.ActiveTypeChanged += HandleDtmActiveTypeChanged;
                    dtm.DeviceTypeCheckFinished += HandleDtmDeviceTypeCheckFinished;
                    dtm.OnlineStateChanged += HandleDtmOnlineStateChanged;
                }
                else
                {
                    dtm.ActiveTypeChanged -= HandleDtmActiveTypeChanged;
                    dtm.DeviceTypeCheckFinished -= HandleDtmDeviceTypeCheckFinished;
                    dtm.OnlineStateChanged -= HandleDtmOnlineStateChanged;
                }
            }
            catch (Exception exception)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.ExceptionOccuredWhileRegisteringDtmEventHandlers, exception);
                if (!connect)
                {
                    message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.ExceptionOccuredWhileUnregisteringDtmEventHandlers, exception);
                }
                LogEvent(LogEventTypeEnum.exception, message, exception);
                // Registration failures are rethrown so that StateFromInitialToCreated can abort
                // creation. Unregistration failures are also rethrown and swallowed by the
                // callers.
                throw;
            }
        }

        private void ConnectDtmRunningEvents(bool connect)
        {
            IDtm dtm = Dtm;
            if (dtm == null)
            {
                throw new InvalidOperationException();
            }
            try
            {
                // Each sub-interface is read once so that connect and disconnect use the same
                // objects. A null sub-interface is skipped.
                INetworkData networkData = Dtm.NetworkData;
                IDeviceData deviceData = Dtm.DeviceData;
                IInstanceData instanceData = Dtm.InstanceData;
                IProcessData ioData = Dtm.ProcessData;
                IFunction functionData = Dtm.Functions;
                IChannels channelsData = dtm.Channels;

                if (connect)
                {
                    // The handlers attach and detach symmetrically. Each one logs and forwards to
                    // its matching virtual On… hook.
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
                        instanceData.DataValueChanged += HandleInstanceDataValueChanged;
                    }
                    if (ioData != null)
                    {
                        ioData.ProcessDataChanged += HandleProcessDataChanged;
                    }
                    if (functionData != null)
                    {
                        functionData.FunctionsChanged += HandleFunctionsChanged;
                    }
                    if (channelsData != null)
                    {
                        channelsData.ChannelsChanged += HandleChannelsChanged;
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
                        instanceData.DataValueChanged -= HandleInstanceDataValueChanged;
                    }
                    if (ioData != null)
                    {
                        ioData.ProcessDataChanged -= HandleProcessDataChanged;
                    }
                    if (functionData != null)
                    {
                        functionData.FunctionsChanged -= HandleFunctionsChanged;
                    }
                    if (channelsData != null)
                    {
                        channelsData.ChannelsChanged -= HandleChannelsChanged;
                    }
                }
            }
            catch (Exception exception)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.ExceptionOccuredWhileRegisteringDtmRunningEventHandlers, exception);
                if (!connect)
                {
                    message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.ExceptionOccuredWhileUnregisteringDtmRunningEventHandlers, exception);
                }
                // Unlike ConnectDtmEvents, failures here are logged and not rethrown, so a start
                // or release continues without running events.
                LogEvent(LogEventTypeEnum.exception, message, exception);
            }
        }

        #endregion

        internal void InitializeBusAddressAfterLoad()
        {
            Fdt2DtmState state = Fdt2DtmState;
            // Network data is only queried while the DTM is Running or communicating. Otherwise
            // nothing happens.
            if (state != Fdt2DtmState.Running && state != Fdt2DtmState.CommunicationAllowed)
            {
                return;
            }
            INetworkData networkData = Dtm.NetworkData;
            IEnumerable<BusCategory> activeProtocols = ActiveProtocols;
            // An empty or missing cache falls back to the DTM's own list and caches it. For
            // example, a null cache and two protocols from the DTM leave ActiveProtocols with
            // those two.
            if (activeProtocols == null || !activeProtocols.Any())
            {
                activeProtocols = networkData.ActiveProtocols;
                if (activeProtocols != null)
                {
                    ActiveProtocols = activeProtocols;
                }
            }
            // With no active protocol there is no bus address to initialize.
            if (activeProtocols == null || !activeProtocols.Any())
            {
                return;
            }
            // Check whether or not the FDT2 bus address is already initialized with the BusAddress info
            AddressInfo addressInfo = DtmData.GetFdt2BusAddress(activeProtocols.First().ProtocolId);
            // A stored address for the first active protocol counts as proof that initialization
            // already happened, and no protocol is queried.
            if (addressInfo != null)
            {
                return;
            }
            LogEvent(LogEventTypeEnum.info, "Retrieve the FDT2 bus address from DTM.");
            var changed = false;
            // For example, with two protocols where only the second lookup fails, the first
            // address is stored and changed becomes true.
            foreach (BusCategory protocol in activeProtocols)
            {
                Guid protocolId = protocol.ProtocolId;
                AddressInfo newAddressInfo = null;
                try
                {
                    // Only FdtOperationFailedException is caught and logged. Other exceptions
                    // propagate to the caller.
                    newAddressInfo = networkData.GetAddressInfo(protocolId);
                }
                catch (FdtOperationFailedException ex)
                {
                    var message = string.Format("Get address info of protocol {0} from DTM failed.", protocol.ProtocolName);
                    LogEvent(LogEventTypeEnum.exception, message, ex);
                }
                if (newAddressInfo != null)
                {
                    DtmData.SetFdt2BusAddress(protocolId, newAddressInfo);
                    changed = true;
                }
            }
            // Listeners are notified only when at least one address was stored. Unlike
            // ConfigurationCallback, no Flush is made here.
            if (changed)
            {
                Events.OnDtmChanged(this, DtmId);
                Events.OnDtmParameterChanged(this, DtmId);
            }
        }

        #endregion

        #region FDT2 event handlers

        private void HandleDtmOnlineStateChanged(Guid dtmSystemTag, OnlineState onlineState, CommunicationError error)
        {
            // A missing error or descriptor is logged as "(null)".
            string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmStateMachineEventRaisedDtmOnlineStateChanged,
                dtmSystemTag, onlineState, (error != null && error.ErrorDescriptor != null) ? error.ErrorDescriptor : "(null)");
            LogEvent(LogEventTypeEnum.fdtInfo, message);
            DTMStateEnum newDtmState;
            lock (_stateLock)
            {
                // The online state is stored and OnStateChanged is called with the unchanged FDT2
                // state, so the log shows the new online state.
                OnlineState = onlineState;
                // OnStateChanged repeats the lifetime callback of the current FDT2 state, so while
                // Running each report calls OnContainerStarted(true) again.
                OnStateChanged(Fdt2DtmState, onlineState);
                newDtmState = DTMState;
            }
            // The derived state is captured under the lock and published after it, so for example
            // going from GoingOnline to Online changes goingOnline to online.
            RaiseStateChangedEvent(newDtmState);
        }

        private void HandleDtmDeviceTypeCheckFinished(Guid dtmSystemTag, DeviceTypeCheckResult checkResult)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.DtmStateMachineEventRaisedDtmDeviceTypeCheckFinished);
        }

        private void HandleDtmActiveTypeChanged(Guid dtmSystemTag, TypeInfo newType)
        {
            // A null new type is only shown as "(null)" in the log. It is still passed to the
            // provider constructor below.
            string activeType = (newType != null) ? newType.Id.ToString() : "(null)";
            string message = string.Format(CultureInfo.InvariantCulture,
                RuntimeFrameResources.DtmStateMachineEventRaisedDtmActiveTypeChanged, activeType);

            //get current TypeInfo and update
            var newDeviceTypeInfo = new Fdt2TypeInfoProvider(newType, (Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo);
            // The new provider combines the reported type with the current provider, and becomes
            // the DTM data's active device type info.
            DtmData.UpdateActiveDeviceTypeInfo(newDeviceTypeInfo);

            LogEvent(LogEventTypeEnum.fdtInfo, message);
        }

        private void HandleNetworkDataAddressInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses)
        {
            string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmStateMachineEventRaisedNetworkDataAddressInfoChanged, protocolId);
            LogEvent(LogEventTypeEnum.fdtInfo, message);
            // Forwarded after logging. The hook runs on whatever thread the DTM raises the event
            // on, without the state lock.
            OnNetworkDataAddressInfoChanged(dtmSystemTag, protocolId, changedDeviceAddresses);
        }

        private void HandleNetworkDataInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmStateMachineEventRaisedNetworkDataInfoChanged, protocolId);
            LogEvent(LogEventTypeEnum.fdtInfo, message);
            // Same pattern as the other handlers: log the event, then forward all arguments
            // unchanged to the virtual hook.
            OnNetworkDataInfoChanged(dtmSystemTag, protocolId, changedNetworkDataItems);
        }

        private void HandleDeviceDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedaccessbiledata)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.DtmStateMachineEventRaisedDeviceDataInfoChanged);
            OnDeviceDataInfoChanged(dtmSystemTag, changedaccessbiledata);
        }

        private void HandleInstanceDataValueChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.DtmStateMachineEventRaisedInstanceDataValueChanged);
            OnInstanceDataValueChanged(dtmSystemTag, changedAccessbileData);
        }

        private void HandleInstanceDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.DtmStateMachineEventRaisedInstanceDataInfoChanged);
            OnInstanceDataInfoChanged(dtmSystemTag, changedAccessbileData);
        }

        private void HandleProcessDataChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedIoSignalInfos)
        {
            string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmStateMachineEventRaisedProcessDataChanged);
            LogEvent(LogEventTypeEnum.fdtInfo, message);
            OnProcessDataChanged(dtmSystemTag, protocolId, changedIoSignalInfos);
        }

        private void HandleFunctionsChanged(Guid dtmSystemTag, FunctionInfo functions)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.DtmStateMachineEventRaisedFunctionsChanged);
            OnFunctionsChanged(dtmSystemTag, functions);
        }

        private void HandleChannelsChanged(Guid dtmSystemTag, CommunicationChannelInfo communicationChannelInfo)
        {
            LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.DtmStateMachineEventRaisedChannelsChanged);
            OnChannelsChanged(dtmSystemTag, communicationChannelInfo);
        }
        #endregion
    }
}
