/*
 * Drives an FDT 1.x DTM COM object through its lifecycle as a chain of guarded state transitions:
 * creation in a surrogate process (up), persistence init or load, Environment, InitNew, Config,
 * then SetCommunication and the online callbacks. Each PerformStateTransition method returns
 * without effect unless DtmState is its expected source state and FinalDtmState allows the target,
 * so StartDtm and the online and dispose requests can call them in a fixed order and only the
 * applicable steps run. Going offline calls PrepareToReleaseCommunication and blocks until the DTM
 * calls back through OnPreparedToReleaseCommunication, then calls ReleaseCommunication. Disposal
 * calls PrepareToRelease to reach zombie, and the OnPreparedToRelease callback posts FinalDispose,
 * which releases the COM objects and returns to notExisting. A nesting busy counter suppresses or
 * replaces the external state notifications raised to listeners.
 */
using System;
using System.Globalization;
using System.Xml;

using Fdt.Datatypes;
using Fdt.InteractionManager;
using Fdt.Transformers;

using Fdt.FrameComponent.Utilities;

using Interop.NativeUtilities;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.WinApi;

using MelmeNix.Runtime.Fdt1Runtime.PlatformDependent;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// Abstract base that layers the state machine over the persistence base; subclasses must
    /// supply BeforeStateTransitionFromRunningToConfigured. It also implements
    /// IDTMStatemachineManipulator, and it passes itself as that interface to the callback
    /// interceptor in PerformStateTransitionFromNotExistingToUp, so the interceptor can force
    /// states through ManipulateStateTo.
    /// </summary>
    internal abstract class Fdt1DtmStateMachine : Fdt1DtmPersistence, IDTMStatemachineManipulator, IDisposable
    {
        /// <summary>
        /// Milliseconds to block before every SetCommunication call, read from the
        /// DTMSetCommunicationDelay setting; the default 0 means no wait.
        /// </summary>
        private readonly int _dtmSetCommunicationDelay;
        /// <summary>
        /// Milliseconds to wait for OnPreparedToReleaseCommunication after
        /// PrepareToReleaseCommunication, from DTMOfflineRequestTimeout with a default of 10000;
        /// OnProgress restarts this timeout.
        /// </summary>
        private readonly int _dtmOfflineRequestTimeout;

        /// <summary>
        /// Container object handed to the DTM in Environment/Environment2. It starts as this, is
        /// replaced by the native synchronizer in the constructor and possibly by a custom
        /// environment during creation, and is cleared in
        /// PerformStateTransitionFromZombieToNotExisting.
        /// </summary>
        private IFdtContainer _dtmEnvironment;
        /// <summary>
        /// Native synchronizer wrapping this object, or null if the helper returns none; released
        /// when the DTM reaches notExisting.
        /// </summary>
        private IFdtContainer _dtmCallbackSynchronizer;
        /// <summary>
        /// Environment obtained from the callback interceptor or a custom wrapper; released when
        /// the DTM reaches notExisting.
        /// </summary>
        private IFdtContainer _customDtmEnvironment;

        /// <summary>
        /// Channel container accepted by the last successful SetCommunication; it is disposed and
        /// cleared when communication is released, and also in CallSetCommunication when the call
        /// fails.
        /// </summary>
        private CommChannelContainer _commChannelContainer;

        /// <summary>
        /// Busy nesting depth; SetDtmBusyState(true) adds one and SetDtmBusyState(false) subtracts
        /// one but never goes below zero.
        /// </summary>
        private int _busy;
        /// <summary>
        /// True only while SetCommunication is in progress, so an online callback that arrives
        /// before SetCommunication returns is accepted even though the state is not yet
        /// communicationSet.
        /// </summary>
        private bool _callingSetCommunication;

        /// <summary>
        /// Non-null only while an offline request is waiting for the DTM's
        /// PrepareToReleaseCommunication callback; the callback signals it and progress reports
        /// restart its timeout.
        /// </summary>
        private DynamicWaitEvent _offlineRequestEvent;

        /// <summary>
        /// Shutdown wait in milliseconds, refilled from DTMShutdownTimeout (default 5000) by
        /// ResetPrepareToReleaseWaitTime.
        /// </summary>
        protected int _prepareToReleaseWaitTime;
        /// <summary>
        /// Surrogate process that hosts the DTM; null when creation returned no process or after
        /// cleanup.
        /// </summary>
        protected Fdt1SurrogateProcessWrapper _dtmProcess;

        protected Fdt1DtmStateMachine(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // online is the last target here, so by default no transition is held back by the
            // FinalDtmState checks.
            FinalDtmState = DTMStateMachineEnum.online;
            FdtVersionToCallEnvironmentFor = null;

            _dtmOfflineRequestTimeout = Settings.GetSetting(
                "configuration/appSettings/timeouts/add[@key = \"DTMOfflineRequestTimeout\"]", 10000);

            _dtmSetCommunicationDelay = Settings.GetSetting(
                "configuration/appSettings/timeouts/add[@key = \"DTMSetCommunicationDelay\"]", 0);

            _dtmEnvironment = this;
            // If the native helper returns null, the DTM is given this object directly as its
            // environment.
            _dtmCallbackSynchronizer = NativeUtilities.CreateDtmCallbackSynchronizer(_dtmEnvironment);
            if (_dtmCallbackSynchronizer != null) {
                _dtmEnvironment = _dtmCallbackSynchronizer;
            }

            // -1 stands for "no surrogate process"; it is reset to -1 before each creation
            // attempt.
            DtmProcessId = -1;
        }

        internal IFdt1SurrogateController SurrogateController
        {
            get
            {
                // Null before the DTM is created in a surrogate and again after cleanup.
                if (_dtmProcess == null)
                    return null;

                return _dtmProcess.SurrogateController;
            }
        }

        protected bool IsBusyCore
        {
            get { return (_busy > 0); }
        }

        protected FDTVersion FdtVersionToCallEnvironmentFor { get; set; }
        protected DTMStateMachineEnum FinalDtmState { get; set; }
        protected int DtmProcessId { get; private set; }
        protected DTMThreadingModelEnum DtmThreadingModel { get; set; }

        #region IFdtEventSink implementation

        /// <summary>
        /// The DTM has finished PrepareToRelease: the state becomes zombie, and FinalDispose is
        /// queued through Post instead of running inside this callback, so the COM objects are
        /// released after the DTM's call has returned.
        /// </summary>
        public override void OnPreparedToRelease(string systemTag)
        {
            base.OnPreparedToRelease(systemTag);

            SetDtmState(DTMStateMachineEnum.zombie);

            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
            synchronizationContext.Post(FinalDispose);
        }

        public override void OnPreparedToReleaseCommunication(string systemTag)
        {
            base.OnPreparedToReleaseCommunication(systemTag);

            // Marks communicationSet before signalling, so the waiting offline request sees the
            // new state when it resumes.
            SetDtmState(DTMStateMachineEnum.communicationSet);

            // A callback without a pending offline request is only logged.
            if (_offlineRequestEvent == null) {
                this.LogEvent(LogEventTypeEnum.fdtInfo,
                    DTMContainerResources.DTMStateMachine028);
            } else {
                _offlineRequestEvent.Set();
            }
        }

        public override void OnProgress(string systemTag, string title, short percent, bool show)
        {
            base.OnProgress(systemTag, title, percent, show);

            // While the DTM keeps reporting progress, the offline wait does not time out, because
            // each report restarts its timeout.
            if (_offlineRequestEvent != null) {
                _offlineRequestEvent.ResetTimeout();
            }

            // During disposal each progress report refreshes the shutdown wait time from the
            // settings.
            if (DtmContainerState == DtmContainerState.DisposeCurrentlyActive) {
                ResetPrepareToReleaseWaitTime();
            }
        }

        public override void OnOnlineStateChanged(string systemTag, bool onlineState)
        {
            base.OnOnlineStateChanged(systemTag, onlineState);

            // Online callbacks are routed into the transitions, which ignore them when the current
            // state does not fit.
            if (onlineState) {
                PerformStateTransitionFromCommunicationSetToOnline();
            } else {
                PerformStateTransitionFromOnlineToCommunicationSet();
            }
        }

        #endregion

        #region IDTMStatemachineManipulator implementation

        public void ManipulateStateTo(DTMStateMachineEnum state)
        {
             // Sets the state directly: no transition guards run and no state-changed event is
             // raised.
             SetDtmState(state);
        }

        #endregion

        public void Dispose()
        {
            // Disposes only the pending offline wait event, if any; the DTM itself is released
            // through the dispose requests.
            if (_offlineRequestEvent != null) {
                _offlineRequestEvent.Dispose();
            }
        }

        /// <summary>
        /// Example: true, true, false leaves _busy at 1 and busy is still reported; the next false
        /// brings it to 0, runs CheckActiveStateChanged, and reports the state derived from
        /// DtmState. A false at 0 changes nothing but still raises a notification.
        /// </summary>
        internal void SetDtmBusyState(bool busy)
        {
            if (busy) {
                _busy++;
            } else if (_busy > 0) {
                _busy--;
                if (_busy == 0) {
                    CheckActiveStateChanged();
                }
            }

            if (IsBusyCore) {
                RaiseDtmStateChanged(DTMStateEnum.busy);
                return;
            }

            // Internal states other than these three, including configured and goingOnline, are
            // reported externally as running.
            switch (DtmState) {
                case DTMStateMachineEnum.communicationSet:
                    RaiseDtmStateChanged(DTMStateEnum.communicationSet);
                    return;
                case DTMStateMachineEnum.online:
                    RaiseDtmStateChanged(DTMStateEnum.online);
                    return;
                case DTMStateMachineEnum.destroyed:
                    RaiseDtmStateChanged(DTMStateEnum.destroyed);
                    return;
            }

            RaiseDtmStateChanged(DTMStateEnum.running);
        }

        internal void SetDtmLanguage(CultureInfo culture)
        {
            // Stores the culture and immediately forwards its LCID to the DTM.
            Culture = culture;
            SetDtmLanguage();
        }

        internal void SetDtmLanguage()
        {
            // The LCID is read from Culture, so Culture must be set before this call.
            int lcid = Culture.LCID;

            try {
                string setLanguageInfoMessage = (IsBlockDevice ? DTMContainerResources.DTMStateMachine067 : DTMContainerResources.DTMStateMachine054) +
                    DTMContainerResources.BlankString + lcid;
                this.LogEvent(LogEventTypeEnum.fdtInfo, setLanguageInfoMessage);

                // Any exception, including one from the DTM, is logged and swallowed, so a failed
                // language change never stops a state transition.
                Fdt12XDtmObject.SetLanguage(lcid);
            } catch (Exception e) {
                this.LogEvent(LogEventTypeEnum.exception, e.Message, e);
            }
        }

        internal DynamicWaitEvent CreateWaitEvent()
        {
            // Passes whether the DTM uses the shared-thread model as the event's first constructor
            // argument.
            return new DynamicWaitEvent(DtmThreadingModel == DTMThreadingModelEnum.sharedThread, false);
        }

        internal void SetDtmTestMock(IDtm dtmObject)
        {
            // Only allowed before a DTM object exists; PerformStateTransitionFromNotExistingToUp
            // creates an object only while Fdt12XDtmObject is null.
            if (Fdt12XDtmObject != null) {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionCannotSetDtmObject);
            }

            Fdt1Dtm = dtmObject;
        }

        /// <summary>
        /// Brings the DTM to configured. With loadFromDatabase, stored instance data chooses
        /// between load, import and new; without it, the DTM is always created new.
        /// </summary>
        protected virtual void StartDtm(bool loadFromDatabase)
        {
            PerformStateTransitionFromNotExistingToUp();

            if (loadFromDatabase) {
                byte[] dtmData = null;

                // Read errors are swallowed and leave dtmData null, so unreadable data is treated
                // like missing data and the DTM starts as new.
                try {
                    if (DtmData.PersistentData.InstanceData.ContainsKey(Fdt1InstanceDataId)) {
                        dtmData = DtmData.PersistentData.InstanceData[Fdt1InstanceDataId].ReadData();
                    }
                } catch {
                }

                if ((dtmData != null) && (dtmData.Length > 0)) {
                    // Imported data is applied to a freshly configured DTM through the import path
                    // instead of a persistence load. The flag is then cleared, and the early
                    // return skips the final Config step because the DTM is already configured.
                    if (DtmData.ImportedButNotStarted) {
                        PerformStateTransitionFromUpToNewCreated();
                        PerformStateTransitionFromNewCreatedToNewEnabled();
                        PerformStateTransitionFromNewEnabledToRunning();
                        PerformStateTransitionFromRunningToConfigured();

                        var exportD = new DTMImportExportData(DtmData.DeviceTypeInfo, DtmId, DtmData.XmlParameterTag, 
                            dtmData, DTMImportExportData.DTMExportFormatEnum.dtmImportExport);
                        var iBehavior = new ImportBehavior();
                        InvokeImport(exportD, iBehavior);

                        DtmData.ImportedButNotStarted = false;
                        return;
                    } else {
                        // Regular load: persistence load with the stored bytes, then Environment;
                        // Config follows at the end of the method.
                        PerformStateTransitionFromUpToExistingCreated(dtmData);
                        PerformStateTransitionFromExistingCreatedToRunning();
                    }
                } else {
                    this.LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMStateMachine056);

                    PerformStateTransitionFromUpToNewCreated();
                    PerformStateTransitionFromNewCreatedToNewEnabled();
                    PerformStateTransitionFromNewEnabledToRunning();
                }
            } else {
                PerformStateTransitionFromUpToNewCreated();
                PerformStateTransitionFromNewCreatedToNewEnabled();

                // A 1.2.x type with empty XML device type info stops at newEnabled: InitNew and
                // Config are not called and the method returns.
                var fdt12TypeInfo = DtmData.DeviceTypeInfo as Fdt12xTypeInfoProvider;
                if (fdt12TypeInfo != null) {
                    string xmlDeviceTypeInfo = fdt12TypeInfo.XmlDeviceTypeInfo;
                    if (String.IsNullOrEmpty(xmlDeviceTypeInfo)) {
                        return;
                    }
                }

                PerformStateTransitionFromNewEnabledToRunning();
            }

            // Has no effect if an earlier step stopped before running, for example when
            // FinalDtmState caps the start.
            PerformStateTransitionFromRunningToConfigured();
        }

        /// <summary>
        /// Runs inside the Config step's try block just before Config, so an exception here is
        /// reported as a DTMStartException and the state stays running.
        /// </summary>
        protected abstract void BeforeStateTransitionFromRunningToConfigured();

        protected virtual void DisposeDtmRequest(bool forced)
        {
            // Logs the request together with the forced flag.
            string requestInfoMessage = DTMContainerResources.DTMStateMachine038 + DTMContainerResources.BlankString + forced;
            this.LogEvent(LogEventTypeEnum.info, requestInfoMessage);

            // Unless forced, disposal is refused while any busy level is open.
            if (IsBusyCore && !forced) {
                throw new DTMDisposeException(this, DtmId, DTMContainerResources.DTMStateMachine037);
            }

            // Communication is released first whenever the state is at or beyond communicationSet
            // in the enum order.
            if (DtmState >= DTMStateMachineEnum.communicationSet) {
                DtmOfflineRequest(forced);
            }

            // States before Environment was called go straight to zombie;
            // PerformStateTransitionFromConfiguredToZombie then does nothing for them.
            FixErroneousStatesForDispose();

            PerformStateTransitionFromConfiguredToZombie(forced);
        }

        protected virtual void DeleteAndDisposeDtmRequest(bool forced)
        {
            this.LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMStateMachine039);
            
            // Without forced, a failure to prepare deletion or to reach zombie is rethrown and
            // disposal does not happen.
            try {
                PerformStateTransitionFromConfiguredToDestroyed();
                PerformStateTransitionFromDestroyedToZombie();
            } catch (Exception) {
                if (!forced) {
                    throw;
                }
            }

            // Always forced, so the busy check is skipped. If the delete path already reached
            // zombie, the transition inside returns without calling PrepareToRelease a second
            // time.
            DisposeDtmRequest(true);
        }

        protected virtual void Dispose(bool disposing)
        {
            // Only the offline wait event is released here, and the field is cleared so a later
            // Dispose call does nothing more.
            if (disposing) {
                if (_offlineRequestEvent != null) {
                    _offlineRequestEvent.Dispose();
                    _offlineRequestEvent = null;
                }
            }
        }

        /// <summary>
        /// Issuing a go online request
        /// </summary>
        protected void DtmOnlineRequest(CommChannelContainer commChannelContainer)
        {
            this.LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMStateMachine035);

            // A DTM that already has communication is left as it is.
            if (DtmState == DTMStateMachineEnum.communicationSet || DtmState == DTMStateMachineEnum.online) {
                return;
            }

            // Any state other than configured starts the DTM from stored data first. If the start
            // stops before configured, the next call does nothing.
            if (DtmState != DTMStateMachineEnum.configured) {
                StartDtm(true);
            }

            this.PerformStateTransitionFromConfiguredToCommunicationSet(commChannelContainer);
        }

        /// <summary>
        /// Issuing a go offline request
        /// </summary>
        protected void DtmOfflineRequest(bool forced)
        {
            string requestInfoMessage = DTMContainerResources.DTMStateMachine036 + DTMContainerResources.BlankString + forced;
            this.LogEvent(LogEventTypeEnum.info, requestInfoMessage);

            // Unless forced, going offline is refused while busy.
            if (IsBusyCore && !forced) {
                throw new DTMOfflineRequestException(this, DtmId, DTMContainerResources.DTMStateMachine037);
            }

            // The progress stop notification is sent even if the transition throws.
            try {
                OnDtmProgressOperationStarted();

                this.PerformStateTransitionFromCommunicationSetToConfigured(forced);
            } finally {
                OnDtmProgressOperationStopped();
            }
        }

        protected void RaiseDtmStateChanged(DTMStateEnum dtmState, CommunicationError error)
        {
            // Only notifications without an error update the external state and the internal
            // state; the event itself is always raised, also when an error is present.
            if (error == null) {
                ExternalDtmState = dtmState;

                // Only these four external states map to internal states; any other value changes
                // only ExternalDtmState.
                switch (dtmState) {
                    case DTMStateEnum.goingOffline:
                        SetDtmState(DTMStateMachineEnum.goingOffline);
                        break;
                    case DTMStateEnum.goingOnline:
                        SetDtmState(DTMStateMachineEnum.goingOnline);
                        break;
                    case DTMStateEnum.online:
                        SetDtmState(DTMStateMachineEnum.online);
                        break;
                    case DTMStateEnum.communicationSet:
                        SetDtmState(DTMStateMachineEnum.communicationSet);
                        break;
                }
            }

            this.Events.OnDtmStateChanged(this, DtmId, dtmState, error);
        }

        protected void RaiseDtmStateChanged(DTMStateEnum dtmState)
        {
            RaiseDtmStateChanged(dtmState, null);
        }

        protected void RaiseDtmStateChanged(string dtmStateXml)
        {
            try {
                var xmlDoc = new XmlDocument();
                // A null resolver keeps the XML load from fetching external resources.
                xmlDoc.XmlResolver = null;
                var nsManager = new XmlNamespaceManager(xmlDoc.NameTable);
                nsManager.AddNamespace("ns", "x-schema:DTMStateSchema.xml");
                nsManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

                xmlDoc.LoadXml(dtmStateXml);

                // Reads the namespaced dtmStateMachine attribute of CurrentState and matches it to
                // an enum name without regard to case.
                XmlNode xmlCurrentState = xmlDoc.SelectSingleNode("ns:FDT/ns:DtmStateTransition/ns:CurrentState", nsManager);
                XmlAttributeCollection attributeCollection = xmlCurrentState.Attributes;
                XmlAttribute dtmStateMachine = attributeCollection["dtmStateMachine", "x-schema:FDTDataTypesSchema.xml"];
                var currentState = (DTMStateEnum) Enum.Parse(typeof (DTMStateEnum), dtmStateMachine.Value, true);
                // A communicationSet report while the container is still at configured or earlier
                // is passed on as running, so an early DTM report does not skip the container's
                // own SetCommunication transition.
                if (DtmState <= DTMStateMachineEnum.configured && currentState == DTMStateEnum.communicationSet) {
                    currentState = DTMStateEnum.running;
                }

                // The optional CommunicationError node turns into an error object; a missing
                // descriptor attribute becomes "???".
                XmlNode xmlCommunicationError = xmlDoc.SelectSingleNode("ns:FDT/ns:DtmStateTransition/fdt:CommunicationError", nsManager);
                CommunicationError error = null;
                if (xmlCommunicationError != null) {
                    attributeCollection = xmlCommunicationError.Attributes;
                    string tag = attributeCollection["tag"].Value;
                    string communicationError = attributeCollection["communicationError"].Value;
                    var errorEnumValue = (CommunicationErrorEnum) Enum.Parse(typeof (CommunicationErrorEnum), communicationError, true);
                    XmlAttribute descriptor = attributeCollection["descriptor"];
                    string descriptorValue = (descriptor == null) ? "???" : descriptor.Value;
                    error = new CommunicationError(errorEnumValue, tag, descriptorValue);
                }

                RaiseDtmStateChanged(currentState, error);
            } catch (Exception e) {
                this.LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMStateMachine068, e.Message);
            }
        }

        protected virtual void FinalDispose()
        {
            // Does nothing unless the state is zombie.
            PerformStateTransitionFromZombieToNotExisting();
        }

        protected void ResetPrepareToReleaseWaitTime()
        {
            _prepareToReleaseWaitTime = Settings.GetSetting(
                "configuration/appSettings/timeouts/add[@key = \"DTMShutdownTimeout\"]", 5000);
        }

        private void CallEnvironment()
        {
            // No explicit version set: a DTM that implements IDtm2 gets Environment2 with 1.2.1
            // environment information; otherwise the plain Environment call is used.
            if (FdtVersionToCallEnvironmentFor == null) {
                var fdt20 = Fdt12XDtmObject as IDtm2;
                if (fdt20 != null) {
                    this.LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMStateMachine069);

                    string environmentInformationXml = XmlFunctions.CreateDtmEnvironmentInformationXml(FDTVersion.FdtVersion121);
                    bool success = fdt20.Environment2(DtmId, _dtmEnvironment, environmentInformationXml);
                    // A false return from the DTM aborts the start with a DTMStartException.
                    if (!success) {
                        throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine017);
                    }
                } else {
                    string message = IsBlockDevice ? DTMContainerResources.DTMStateMachine058 : DTMContainerResources.DTMStateMachine043;
                    this.LogEvent(LogEventTypeEnum.fdtInfo, message);
                    
                    bool success = Fdt12XDtmObject.Environment(DtmId, _dtmEnvironment);
                    if (!success) {
                        throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine013);
                    }
                }
            } else if (FdtVersionToCallEnvironmentFor >= FDTVersion.FdtVersion121 && Fdt12XDtmObject is IDtm2) {
                this.LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMStateMachine069);

                string environmentInformationXml = XmlFunctions.CreateDtmEnvironmentInformationXml(FdtVersionToCallEnvironmentFor);
                bool success = ((IDtm2) Fdt12XDtmObject).Environment2(DtmId, _dtmEnvironment, environmentInformationXml);
                if (!success) {
                    throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine017);
                }
            } else {
                string message = IsBlockDevice ? DTMContainerResources.DTMStateMachine058 : DTMContainerResources.DTMStateMachine043;
                this.LogEvent(LogEventTypeEnum.fdtInfo, message);
                
                bool success = Fdt12XDtmObject.Environment(DtmId, _dtmEnvironment);
                if (!success) {
                    throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine013);
                }
            }
        }


        /// <summary>
        /// Set DTM state to local state.
        /// Governs DTM to DtmContainer synchronization.
        /// </summary>
        /// <param name="newState">New DTM state</param>
        private void SetDtmState(DTMStateMachineEnum newState)
        {
            // Setting the same state again does nothing: no log and no active-state check.
            if (newState == DtmState) return;
            DTMStateMachineEnum oldStateDtm = DtmState;

            // Important: set state now.
            // In case of a callback from Dtm during this state start procedure,
            // a correct state is determined in DtmContainer.
            DtmState = newState;

            // Falling back to configured from a later state, such as communicationSet to
            // configured after going offline, triggers CheckActiveStateChanged.
            if (newState == DTMStateMachineEnum.configured && oldStateDtm > newState) {
                CheckActiveStateChanged();
            }


            this.LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMStateMachine055
                + DTMContainerResources.BlankString + newState);
        }

        private void PerformStateTransitionFromNotExistingToUp()
        {
            // Does nothing unless the state is notExisting.
            if (DtmState != DTMStateMachineEnum.notExisting) return;

            DtmProcessId = -1;

            try {
                // An object that already exists, such as one injected by SetDtmTestMock, is reused
                // and no surrogate is started.
                if (Fdt12XDtmObject == null) {
                    TypeInfoProvider typeInfo = DtmData.DeviceTypeInfo;
                    // An empty ProgID is passed on when the type info is not a 1.2.x provider.
                    string progId = String.Empty;
                    if (typeInfo is Fdt12xTypeInfoProvider) {
                        progId = ((Fdt12xTypeInfoProvider) typeInfo).DtmProgId;
                    }

                    // Called before every creation, ahead of CreateDtm.
                    Fdt1DtmContainerManager.FinalDisposeContainers();

                    Fdt1Dtm = Fdt1DtmContainerManager.SurrogateManager.CreateDtm(progId, SystemTag, out _dtmProcess);
                    DtmProcessId = (_dtmProcess != null)
                        ? _dtmProcess.SurrogateController.ProcessId
                        : -1;
                }
            } catch (Exception ex) {
                this.LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMStateMachine010, ex);

                // On failure the partly created surrogate is cleaned up and the COM environment is
                // checked before the error is rethrown as DTMNotInstalledException with the
                // original exception as its inner exception.
                if (_dtmProcess != null) {
                    Fdt1DtmContainerManager.SurrogateManager.CleanupDtm(SystemTag);
                    _dtmProcess = null;
                }

                ComEnvironmentValidator.ValidateFdt100Component();

                throw new DTMNotInstalledException(this, DtmId, DTMContainerResources.DTMStateMachine010, ex);
            }

            // The state is set before the event is raised, so listeners already see up.
            SetDtmState(DTMStateMachineEnum.up);
            RaiseDtmStateChanged(DTMStateEnum.up);

            // The callback interceptor may supply a frame environment. When a custom wrapper
            // ProgID is configured, the created synchronizer wraps it if it also implements
            // ICustomWrapper, and in that case the synchronizer becomes the DTM's environment.
            if (Environment != null && Environment.CallbackInterceptor != null) {
                IDTMCallbackInterceptor cbInterceptor = Environment.CallbackInterceptor;
                if (cbInterceptor != null) {
                    try {
                        IFdtContainer frameEnvironment = cbInterceptor.GetEnvironment(DtmId, _dtmEnvironment);
                        cbInterceptor.SetStatemachine(this);

                        string customWrapperProgId = Settings.GetSetting(
                            "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"FrameCustomWrapperProgId\"]", 
                            (string)null);

                        if (!String.IsNullOrEmpty(customWrapperProgId)) {
                            var synchronizer = NativeUtilities.CreateDtmCallbackSynchronizerWithCustomWrapper(customWrapperProgId) as ISynchronizer;
                            if (synchronizer != null) {
                                synchronizer.Init(this);

                                var wrapper = synchronizer as ICustomWrapper;
                                if (wrapper != null) {
                                    wrapper.Init(frameEnvironment);
                                    _customDtmEnvironment = synchronizer as IFdtContainer;
                                }
                            } else {
                                _customDtmEnvironment = frameEnvironment;
                            }
                        }

                        // Fallback for the case where the synchronizer is not an ICustomWrapper,
                        // or where no wrapper ProgID is configured.
                        if (_customDtmEnvironment == null && frameEnvironment != null) {
                            _customDtmEnvironment = frameEnvironment;
                        }

                        // The chosen environment replaces the native synchronizer as what
                        // Environment passes to the DTM; the synchronizer itself is still released
                        // at teardown.
                        if (_customDtmEnvironment != null) {
                            _dtmEnvironment = _customDtmEnvironment;
                        }
                    } finally {
                        // The interceptor reference is released even if getting the environment or
                        // setting up the wrapper throws.
                        ComObjectHelper.ReleaseComObject(cbInterceptor);
                    }
                }
            }
        }

        private void PerformStateTransitionFromUpToNewCreated()
        {
            if (DtmState != DTMStateMachineEnum.up) return;
            // FinalDtmState caps the start: a target below newCreated leaves the DTM at up.
            if (FinalDtmState < DTMStateMachineEnum.newCreated) return;

            try {
                // Persistence failures become a DTMStartException, and the state stays at up.
                InvokePersistInitNew();
            } catch (Exception e) {
                throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine011, e);
            }

            SetDtmState(DTMStateMachineEnum.newCreated);
        }

        private void PerformStateTransitionFromUpToExistingCreated(byte[] dtmData)
        {
            if (DtmState != DTMStateMachineEnum.up) return;
            // Loading follows the same cap, against existingCreated.
            if (FinalDtmState < DTMStateMachineEnum.existingCreated) return;

            try {
                InvokePersistLoad(dtmData);
            } catch (Exception e) {
                throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine012, e);
            }

            SetDtmState(DTMStateMachineEnum.existingCreated);
        }

        private void PerformStateTransitionFromNewCreatedToNewEnabled()
        {
            if (DtmState != DTMStateMachineEnum.newCreated) return;
            if (FinalDtmState < DTMStateMachineEnum.newEnabled) return;

            try {
                // Environment comes first; for DTMs that support FDT 1.2.1 or later the language
                // is set before InitNew, and then the GUI label is set.
                CallEnvironment();

                FDTVersion fdt121 = FDTVersion.FdtVersion121;

                if (DtmData.DeviceTypeInfo.SupportedFDTVersion >= fdt121) {
                    SetDtmLanguage();
                }

                SetSystemGuiLabel();
            } catch (Exception e) {
                // Any failure in these steps becomes a DTMStartException and the state remains
                // newCreated.
                throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine014, e);
            }

            SetDtmState(DTMStateMachineEnum.newEnabled);
        }

        private void PerformStateTransitionFromNewEnabledToRunning()
        {
            if (DtmState != DTMStateMachineEnum.newEnabled) return;
            if (FinalDtmState < DTMStateMachineEnum.running) return;

            try {
                string ss = XmlFunctions.CreateDtmInitXml(DtmData.DeviceTypeInfo);

                string message = IsBlockDevice ? DTMContainerResources.DTMStateMachine057 : DTMContainerResources.DTMStateMachine044;
                this.LogEvent(LogEventTypeEnum.fdtInfo, message);
                // InitNew receives init XML built from the device type info; a false return is
                // wrapped again by the outer catch.
                bool success = Fdt12XDtmObject.InitNew(ss);
                
                if (!success) {
                    throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine015);
                }
            } catch (Exception e) {
                throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine016, e);
            }

            SetDtmState(DTMStateMachineEnum.running);

            // FDT 1.2 DTMs get their language only after InitNew, unlike 1.2.1 DTMs, which
            // received it during the Environment step.
            if (DtmData.DeviceTypeInfo.SupportedFDTVersion == FDTVersion.FdtVersion12) {
                SetDtmLanguage();
            }

            RaiseDtmStateChanged(DTMStateEnum.running);
        }

        private void PerformStateTransitionFromExistingCreatedToRunning()
        {
            if (DtmState != DTMStateMachineEnum.existingCreated) return;
            if (FinalDtmState < DTMStateMachineEnum.running) return;

            try {
                // For a loaded DTM, only Environment can fail the transition; language and GUI
                // label are set after the state is already running.
                CallEnvironment();
            } catch (Exception e) {
                throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine018, e);
            }

            SetDtmState(DTMStateMachineEnum.running);

            SetDtmLanguage();
            SetSystemGuiLabel();

            RaiseDtmStateChanged(DTMStateEnum.running);
        }

        private void PerformStateTransitionFromRunningToConfigured()
        {
            if (DtmState != DTMStateMachineEnum.running) return;
            if (FinalDtmState < DTMStateMachineEnum.configured) return;

            try {
                // Config receives user information XML;
                // BeforeStateTransitionFromRunningToConfigured runs first, and any failure leaves
                // the state at running.
                string ss = XmlFunctions.CreateFdtUserInformationXml(string.Empty, UserInformation);

                string message = IsBlockDevice ? DTMContainerResources.DTMStateMachine066 : DTMContainerResources.DTMStateMachine045;
                this.LogEvent(LogEventTypeEnum.fdtInfo, message);

                BeforeStateTransitionFromRunningToConfigured();

                if (!Fdt12XDtmObject.Config(ss)) {
                    throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine019);
                }
            } catch (Exception e) {
                throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine020, e);
            }

            SetDtmState(DTMStateMachineEnum.configured);

            // After Config, the private-dialog setting (default false) is logged and passed to the
            // DTM.
            bool allowPrivateDTMDialogs = Settings.GetSetting(
                "configuration/appSettings/userMessage/add[@key = \"allowPrivateDTMDialogs\"]", false);

            string fmt = IsBlockDevice ? DTMContainerResources.DTMStateMachine065 : DTMContainerResources.DTMStateMachine046;
            string privateDialogMessage = String.Format((IFormatProvider)CultureInfo.InvariantCulture, fmt, allowPrivateDTMDialogs);

            this.LogEvent(LogEventTypeEnum.fdtInfo, privateDialogMessage);
            Fdt12XDtmObject.PrivateDialogEnabled(allowPrivateDTMDialogs);
        }

        private void PerformStateTransitionFromConfiguredToZombie(bool forced)
        {
            // Accepts configured, newEnabled and running; every other state is left as it is.
            if (DtmState != DTMStateMachineEnum.configured
                && DtmState != DTMStateMachineEnum.newEnabled
                && DtmState != DTMStateMachineEnum.running) {
                return;
            }

            try {
                CreateZombie();
            } catch (Exception ex) {
                // Without forced the failure is logged and rethrown. With forced it is logged as a
                // warning and the state is left unchanged.
                if (!forced) {
                    this.LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMStateMachine002, ex);
                    throw;
                }

                this.LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMStateMachine001, ex.Message);
            }
        }

        private void CreateZombie()
        {
            // Without a DTM object there is nothing to release and the state stays as it is.
            if (Fdt12XDtmObject == null) return;

            string message = IsBlockDevice ? DTMContainerResources.DTMStateMachine064 : DTMContainerResources.DTMStateMachine047;
            this.LogEvent(LogEventTypeEnum.fdtInfo, message);

            // The manager is told about the disposal before PrepareToRelease is called.
            if (Fdt1DtmContainerManager != null) {
                Fdt1DtmContainerManager.OnDtmContainerDisposing(
                    (Fdt1DtmContainer)this);
            }

            bool success = false;

            try {
                // IsDisposing stays true only if PrepareToRelease succeeds; on a false result or
                // an exception the finally block resets it.
                IsDisposing = true;

                success = Fdt12XDtmObject.PrepareToRelease();
                if (!success) {
                    this.LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMStateMachine021);

                    if (Fdt1DtmContainerManager != null) {
                        Fdt1DtmContainerManager.OnDtmContainerDisposingFailed(
                            (Fdt1DtmContainer)this);
                    }

                    throw new DTMDisposeException(this, DtmId, DTMContainerResources.DTMStateMachine021);
                }
            } finally {
                if (!success) {
                    IsDisposing = false;
                }
            }

            // Persistence cleanup runs only after a successful PrepareToRelease. The DTM's
            // OnPreparedToRelease callback also sets zombie, and whichever of the two runs second
            // changes nothing.
            InvokePersistDispose();

            SetDtmState(DTMStateMachineEnum.zombie);
        }

        private void PerformStateTransitionFromConfiguredToDestroyed()
        {
            // Deletion applies only to a configured DTM.
            if (DtmState != DTMStateMachineEnum.configured) return;

            try {
                string message = IsBlockDevice ? DTMContainerResources.DTMStateMachine059 : DTMContainerResources.DTMStateMachine048;
                this.LogEvent(LogEventTypeEnum.fdtInfo, message);

                bool success = Fdt12XDtmObject.PrepareToDelete();
                if (!success) {
                    throw new DTMDeleteException(this, DtmId, DTMContainerResources.DTMStateMachine025);
                }
            } catch (DTMDeleteException) {
                throw;
            } catch (Exception ex) {
                throw new DTMDeleteException(this, DtmId, DTMContainerResources.DTMStateMachine003, ex);
            }

            // destroyed is both the internal state and the external state reported to listeners.
            SetDtmState(DTMStateMachineEnum.destroyed);
            RaiseDtmStateChanged(DTMStateEnum.destroyed);
        }

        private void PerformStateTransitionFromDestroyedToZombie()
        {
            if (DtmState != DTMStateMachineEnum.destroyed) return;

            try {
                CreateZombie();
            } catch (Exception ex) {
                // Failures after deletion are only logged, so the state can stay destroyed.
                this.LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMStateMachine004, ex.Message);
            }
        }

        private void PerformStateTransitionFromZombieToNotExisting()
        {
            if (DtmState != DTMStateMachineEnum.zombie) return;

            try {
                this.LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMStateMachine049);

                // The DTM is released first, then the environments, then the surrogate process,
                // and finally unused COM libraries are freed.
                ComObjectHelper.FinalReleaseComObject(Fdt1Dtm);
                Fdt1Dtm = null;

                _dtmEnvironment = null;
                if (_dtmCallbackSynchronizer != null) {
                    NativeUtilities.ReleaseDtmCallbackSynchronizer(_dtmCallbackSynchronizer);
                    _dtmCallbackSynchronizer = null;
                }
                if (_customDtmEnvironment != null) {
                    ComObjectHelper.ReleaseComObject(_customDtmEnvironment);
                    _customDtmEnvironment = null;
                }

                if (_dtmProcess != null) {
                    Fdt1DtmContainerManager.SurrogateManager.CleanupDtm(SystemTag);
                    _dtmProcess = null;
                }

                Ole32WinApi.CoFreeUnusedLibraries();
            } catch (Exception ex) {
                // Release errors are logged, and the finally block still moves the state to
                // notExisting.
                this.LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMStateMachine005, ex);
            } finally {
                SetDtmState(DTMStateMachineEnum.notExisting);
            }
        }

        private void PerformStateTransitionFromConfiguredToCommunicationSet(CommChannelContainer commChannelContainer)
        {
            if (DtmState != DTMStateMachineEnum.configured) return;
            // FinalDtmState can keep a configured DTM from ever setting communication.
            if (FinalDtmState < DTMStateMachineEnum.communicationSet) return;

            try {
                CallSetCommunication(commChannelContainer);
            } catch (DTMOnlineRequestException) {
                //Try to spin down the DTM to a safe state
                this.LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMStateMachine006);

                // Tries a forced spin-down. It has an effect only if callbacks during
                // SetCommunication already moved the state to communicationSet or beyond. The
                // original online exception is always rethrown afterwards.
                try {
                    PerformStateTransitionFromCommunicationSetToConfigured(true);
                } catch (DTMOfflineRequestException) {
                    //the state transition failed, we remain in communicationSet (since the DTM has indicated it to us)
                    SetDtmState(DTMStateMachineEnum.communicationSet);
                }

                throw;
            }

            // Possibly the DTM has signalised already these states and the DTM is already Online or GoingOnline.
            if (DtmState == DTMStateMachineEnum.goingOnline || DtmState == DTMStateMachineEnum.online) {
                return;
            }

            // Reached only when no online callback arrived during SetCommunication.
            SetDtmState(DTMStateMachineEnum.communicationSet);
            RaiseDtmStateChanged(DTMStateEnum.communicationSet);
        }

        private void CallSetCommunication(CommChannelContainer commChannelContainer)
        {
            // The delay blocks the calling thread on a private event that nothing signals, so the
            // wait lasts for the configured time.
            if (_dtmSetCommunicationDelay > 0) {
                var evt = new DynamicWaitEvent.Win32Event(false);
                evt.Wait(_dtmSetCommunicationDelay);
            }

            try {
                string startMessage = IsBlockDevice ? DTMContainerResources.DTMStateMachine061 : DTMContainerResources.DTMStateMachine051;
                string failMessage = DTMContainerResources.DTMStateMachine027;

                // A null container means a null channel is passed to SetCommunication, which gets
                // its own log and failure messages.
                if (commChannelContainer == null) {
                    startMessage = IsBlockDevice ? DTMContainerResources.DTMStateMachine060 : DTMContainerResources.DTMStateMachine050;
                    failMessage = DTMContainerResources.DTMStateMachine026;
                }

                CallSetCommunicationForBtmOrDtm(commChannelContainer, startMessage, failMessage);

                return;
            } catch (Exception e) {
                _callingSetCommunication = false;

                // On failure the container passed in is disposed here, so the caller must not use
                // it afterwards.
                if (commChannelContainer != null) {
                    _commChannelContainer = null;
                    commChannelContainer.Dispose();
                }

                // Every failure, including a false return from the DTM, reaches the caller as a
                // DTMOnlineRequestException.
                throw new DTMOnlineRequestException(this, DtmId, DTMContainerResources.DTMStateMachine006, e);
            } finally {
                _callingSetCommunication = false;
            }
        }

        private void CallSetCommunicationForBtmOrDtm(CommChannelContainer commChannelContainer, string startMessage,
                              string failMessage)
        {
            this.LogEvent(LogEventTypeEnum.fdtInfo, startMessage);
            // The flag covers only the SetCommunication call itself, which is when the DTM may
            // already report going online.
            _callingSetCommunication = true;
            IFdtCommunication fdtCommunication = null;
            if (commChannelContainer != null) {
                fdtCommunication = commChannelContainer.Fdt1CommunicationChannel;
            }

            bool success = Fdt12XDtmObject.SetCommunication(fdtCommunication);

            _callingSetCommunication = false;

            if (!success) {
                throw new DTMOnlineRequestException(this, DtmId, failMessage);
            }

            // The container is stored only after the DTM has accepted it.
            _commChannelContainer = commChannelContainer;
        }

        private void PerformStateTransitionFromCommunicationSetToOnline()
        {
            // Accepted only from communicationSet or while SetCommunication is still running;
            // otherwise the online callback is ignored.
            if (!_callingSetCommunication && DtmState != DTMStateMachineEnum.communicationSet) {
                return;
            }

            // Example: the DTM reports online while SetCommunication is running and the state is
            // still configured. communicationSet is set and raised first, then online, so
            // listeners see both steps in order.
            if (_callingSetCommunication && DtmState < DTMStateMachineEnum.communicationSet) {
                SetDtmState(DTMStateMachineEnum.communicationSet);
                RaiseDtmStateChanged(DTMStateEnum.communicationSet);
            }

            SetDtmState(DTMStateMachineEnum.online);

            // While busy, only the internal state changes; the next SetDtmBusyState call that ends
            // busy reports online.
            if (IsBusyCore) return;

            RaiseDtmStateChanged(DTMStateEnum.online);
        }

        private void PerformStateTransitionFromOnlineToCommunicationSet()
        {
            // Only a DTM that is online can fall back; in any other state the offline callback is
            // ignored.
            if (DtmState != DTMStateMachineEnum.online) return;

            SetDtmState(DTMStateMachineEnum.communicationSet);

            if (IsBusyCore) return;

            RaiseDtmStateChanged(DTMStateEnum.communicationSet);
        }

        private void PerformStateTransitionFromCommunicationSetToConfigured(bool forced)
        {
            // Does nothing below communicationSet, which includes configured.
            if (DtmState < DTMStateMachineEnum.communicationSet) {
                return;
            }

            try {
                // The event must exist before PrepareToReleaseCommunication is called, because the
                // DTM may call back before this method waits.
                _offlineRequestEvent = CreateWaitEvent();

                string message = IsBlockDevice ? DTMContainerResources.DTMStateMachine062 : DTMContainerResources.DTMStateMachine052;
                this.LogEvent(LogEventTypeEnum.fdtInfo, message);

                // Phase one: the DTM is asked to prepare, and this thread waits for its callback.
                // Without forced, any failure is rethrown as a DTMOfflineRequestException and the
                // state stays unchanged.
                bool success = Fdt12XDtmObject.PrepareToReleaseCommunication();
                if (!success) {
                    throw new DTMOfflineRequestException(this, DtmId, DTMContainerResources.DTMStateMachine029);
                }

                // Wait returns false when the timeout passes without the callback; progress
                // reports restart the timeout.
                success = _offlineRequestEvent.Wait(_dtmOfflineRequestTimeout);
                if (!success) {
                    throw new DTMOfflineRequestException(this, DtmId, DTMContainerResources.DTMStateMachine030);
                }

                //Indispensible to give the dtm process some time to breathe
                var evt = CreateWaitEvent();
                evt.Wait(100);

                // Cleared so that later OnPreparedToReleaseCommunication callbacks are only
                // logged.
                _offlineRequestEvent = null;

                SetDtmState(DTMStateMachineEnum.communicationSet);
            } catch (Exception ex) {
                _offlineRequestEvent = null;
                if (!forced) {
                    throw new DTMOfflineRequestException(this, DtmId, DTMContainerResources.DTMStateMachine009, ex);
                }

                // With forced, the failure is only logged and the method goes on to
                // ReleaseCommunication.
                this.LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMStateMachine032, ex);
            }

            try {
                string message = IsBlockDevice ? DTMContainerResources.DTMStateMachine063 : DTMContainerResources.DTMStateMachine053;
                this.LogEvent(LogEventTypeEnum.fdtInfo, message);

                // Phase two: communication is released and the stored channel container is
                // disposed.
                bool success = Fdt12XDtmObject.ReleaseCommunication();
                if (!success) {
                    throw new DTMOfflineRequestException(this, DtmId, DTMContainerResources.DTMStateMachine031);
                }

                if (_commChannelContainer != null) {
                    ((IDisposable) _commChannelContainer).Dispose();
                    _commChannelContainer = null;
                }
            } catch (Exception ex) {
                _offlineRequestEvent = null;
                if (!forced) {
                    throw new DTMOfflineRequestException(this, DtmId, DTMContainerResources.DTMStateMachine009, ex);
                }
                // With forced, the channel container is still disposed even though
                // ReleaseCommunication failed.
                if (_commChannelContainer != null) {
                    ((IDisposable) _commChannelContainer).Dispose();
                    _commChannelContainer = null;
                }

                this.LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMStateMachine032, ex);
            }

            // Even after forced failures the DTM ends in configured, which is reported externally
            // as running.
            SetDtmState(DTMStateMachineEnum.configured);
            RaiseDtmStateChanged(DTMStateEnum.running);
        }

        private void FixErroneousStatesForDispose()
        {
            // These states come before Environment was called, so PrepareToRelease is never
            // attempted; they are marked zombie directly, which
            // PerformStateTransitionFromZombieToNotExisting accepts.
            switch (DtmState) {
                case DTMStateMachineEnum.up:
                case DTMStateMachineEnum.newCreated:
                case DTMStateMachineEnum.existingCreated:
                    SetDtmState(DTMStateMachineEnum.zombie);
                    break;
            }
        }
    }
}
