/*
 * Drives an FDT 1.x DTM COM object through its lifecycle: it creates the object in a surrogate
 * process, initialises it with new or stored data, configures it, attaches and releases
 * communication, prepares it for delete and finally releases it. The request methods
 * (DtmOnlineRequest, DtmOfflineRequest, DisposeDtmRequest, DeleteAndDisposeDtmRequest) chain the
 * Enter*, Go* and dispose steps, and each step returns early unless DtmState is where it expects,
 * so steps already passed are skipped. DTM callbacks finish the asynchronous transitions:
 * OnPreparedToReleaseCommunication wakes the wait in GoOffline, OnOnlineStateChanged moves between
 * connected and online, and OnPreparedToRelease posts FinalDispose. ChangeToLocalState changes the
 * internal state, while RaiseDtmStateChanged maps reported states onto it and forwards them to
 * listeners. A busy counter holds back state reports and blocks offline or dispose requests that
 * are not forced.
 */
using System;
using System.Globalization;
using System.Xml;
using Interop.NativeUtilities;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.WinApi;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmInterop;
using Fdt100 = Ralronex.Fdt100;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
#pragma warning disable CS1591

    /// <summary>
    /// Derived classes supply BeforeStateTransitionFromRunningToConfigured. The
    /// IDTMStatemachineManipulator interface lets the callback interceptor, which gets this object
    /// in EnterDtmStarting, set the local state directly through ManipulateStateTo.
    /// </summary>
    internal abstract class DtmStateMachineFdt1 : DtmPersistenceFdt1, IDisposable, IDTMStatemachineManipulator
    {
        #region Fields

        /// <summary>
        /// Timeout for the wait in GoOffline on the DTM's OnPreparedToReleaseCommunication
        /// callback. It is read once from settings and defaults to 10000.
        /// </summary>
        private readonly int _dtmRespondTimeout;
        /// <summary>
        /// Delay applied before communication is attached. The default of 0 skips the delay.
        /// </summary>
        private readonly int _commOnlineStateDelay;
        /// <summary>
        /// Callback container passed to the DTM in Environment or Environment2. It starts as this,
        /// is replaced by the synchronizer wrapper when one is created, and may later be replaced
        /// by the intercepted outgoing interface. ReleaseRuntime nulls it, which makes
        /// EnterDtmStarting rebuild it.
        /// </summary>
        private IFdtContainer _dtmCallbackTarget;
        /// <summary>
        /// Callback synchronizer created by NativeUtilities. It stays null when none is created,
        /// and ReleaseRuntime releases it.
        /// </summary>
        private IFdtContainer _dtmEnvironment;
        /// <summary>
        /// Outgoing callback interface set up by EnterDtmStarting from the callback interceptor.
        /// ReleaseRuntime releases it as a COM object.
        /// </summary>
        private IFdtContainer _dtmCallbackLocalOutgoingInterface;
        /// <summary>
        /// Channel recorded after the last successful SetCommunication. GoOffline disposes it when
        /// communication is released.
        /// </summary>
        private ICommChannelContainer _lastUsedCommChannel;
        /// <summary>
        /// Nesting count of busy notifications. Decrements stop at zero, so unbalanced "not busy"
        /// calls cannot make it negative.
        /// </summary>
        private int _busyCounter;
        /// <summary>
        /// Set only while SetCommunication is running. It lets ReleasedFromOffline accept an online
        /// callback that arrives before the state has reached PreparedForOffline.
        /// </summary>
        private bool _connectedFromOffline;
        /// <summary>
        /// Created by GoOffline, signalled by OnPreparedToReleaseCommunication, and its timeout is
        /// extended by OnProgress. It is null whenever no offline handshake is pending.
        /// </summary>
        private DynamicWaitEvent _waitingForProcessReleasedEvent;
        protected int _prepareToReleaseWaitTime;
        /// <summary>
        /// Surrogate process that hosts the DTM, set through the out parameter of CreateDtm. While
        /// it is non-null, CleanupDtm still has to run for SystemTag.
        /// </summary>
        private protected MelmeNix.DtmRuntime.Surrogate.IFdt1SurrogateProcess _dtmProcess;
        #endregion

        #region Constructor

        /// <summary>
        /// A FinalDtmState of Online lets StartDtm and GoOnline run every step. A null
        /// FdtVersionToCallEnvironmentFor selects the default negotiation in CallDtmEnvironment.
        /// When no callback synchronizer can be created, callbacks go straight to this. A process
        /// id of -1 marks that no surrogate process exists yet.
        /// </summary>
        protected DtmStateMachineFdt1(IBaseAspects baseAspects) : base(baseAspects)
        {
            FinalDtmState = DTMStateMachineEnum.Online;
            FdtVersionToCallEnvironmentFor = null;
            _dtmRespondTimeout = Settings.GetSetting(ParameterNames.DtmRespondTimeoutTag, 10000); 
            _commOnlineStateDelay = Settings.GetSetting(ParameterNames.CommOnlineStateDelayTag, 0);
            _dtmCallbackTarget = this;
            _dtmEnvironment = NativeUtilities.CreateDtmCallbackSynchronizer(_dtmCallbackTarget);
            if (_dtmEnvironment != null)
            {
                _dtmCallbackTarget = _dtmEnvironment;
            }
            SetDtmProcessId(-1);            
        }

        #endregion Constructor

        #region Properties

        /// <summary>
        /// Returns null until EnterDtmStarting has created a surrogate process, and again after
        /// ReleaseRuntime clears it.
        /// </summary>
        internal IFdt1SurrogateController SurrogateController
        {
            get
            {
                return _dtmProcess == null ? null : _dtmProcess.SurrogateController;
            }
        }

        protected bool IsBusyCore => _busyCounter > 0;

        /// <summary>
        /// When null, CallDtmEnvironment uses Environment2 with FDT 1.2.1 information whenever the
        /// DTM implements IDtm2. When set, Environment2 is used only if the value is at least
        /// 1.2.1.
        /// </summary>
        protected FDTVersion FdtVersionToCallEnvironmentFor { get; set; }

        /// <summary>
        /// Upper bound for start-up and going online. Each Enter* step and GoOnline returns without
        /// acting when this value is below the state it would enter. For example, setting
        /// Initialized makes StartDtm stop before InitNew and Config. The comparisons rely on the
        /// enum values being ordered along the lifecycle.
        /// </summary>
        protected DTMStateMachineEnum FinalDtmState { get; set; }

        /// <summary>
        /// Holds -1 until a surrogate process exists, and is reset to -1 at the start of each
        /// EnterDtmStarting.
        /// </summary>
        protected int DtmProcessId { get; private set; }

        private void SetDtmProcessId(int processId)
        {
            DtmProcessId = processId;
        }

        /// <summary>
        /// A value of sharedThread makes CreateWaitEvent create its events with the first
        /// constructor flag set.
        /// </summary>
        protected DTMThreadingModelEnum DtmThreadingModel { get; set; }

        #endregion Properties

        #region DTMStatemachineManipulator Members

        /// <summary>
        /// Called by the DTM once PrepareToRelease has completed. The state is set to Prepared
        /// first, because ReleaseRuntime only acts in that state. FinalDispose is posted to the
        /// synchronization context instead of running inside this callback.
        /// </summary>
        public override void OnPreparedToRelease(string dtmId)
        {
            base.OnPreparedToRelease(dtmId);
            ChangeToLocalState(DTMStateMachineEnum.Prepared);
            IocContainer.Resolve<ISynchronizationContext>(true).Post(FinalDispose);
        }

        /// <summary>
        /// Completes the handshake that GoOffline started with PrepareToReleaseCommunication. If no
        /// wait is pending, for example because it already timed out and was cleared, the callback
        /// is only logged.
        /// </summary>
        public override void OnPreparedToReleaseCommunication(string dtmId)
        {
            base.OnPreparedToReleaseCommunication(dtmId);
            ChangeToLocalState(DTMStateMachineEnum.PreparedForOffline);

            if (_waitingForProcessReleasedEvent == null)
            {
                LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMStateMachine028);
            }
            else
            {
                _waitingForProcessReleasedEvent.Set();
            }
        }

        /// <summary>
        /// Progress reports keep long operations alive. A pending offline wait gets its timeout
        /// restarted, and while the container is being disposed the prepare-to-release wait time is
        /// reloaded. The field is read once into a local so the null check and the call use the
        /// same object even if GoOffline clears the field in between.
        /// </summary>
        public override void OnProgress(string dtmId, string context, short percentage, bool ignored)
        {
            base.OnProgress(dtmId, context, percentage, ignored);
            DynamicWaitEvent waitingForEvent = _waitingForProcessReleasedEvent;
            waitingForEvent?.ResetTimeout();
            if (DtmContainerState == DtmContainerState.DisposeCurrentlyActive)
            {
                ResetPrepareToReleaseWaitTime();
            }
        }

        /// <summary>
        /// Online transitions reported by the DTM: true goes through ReleasedFromOffline and false
        /// through SetToOffline. Each of them ignores the callback when the current state does not
        /// fit.
        /// </summary>
        public override void OnOnlineStateChanged(string dtmId, bool online)
        {
            base.OnOnlineStateChanged(dtmId, online);
            if (online)
            {
                ReleasedFromOffline();
            }
            else
            {
                SetToOffline();
            }
        }

        /// <summary>
        /// Sets the local state without the lifecycle checks. Only ChangeToLocalState's own rules
        /// apply, such as CheckActiveStateChanged when falling back to Configured.
        /// </summary>
        public void ManipulateStateTo(DTMStateMachineEnum state)
        {
            ChangeToLocalState(state);
        }

        public void Dispose()
        {
            _waitingForProcessReleasedEvent?.Dispose();
        }

        #endregion DTMStatemachineManipulator Members

        #region Other Methods

        /// <summary>
        /// Example: two calls with true raise the counter to 2 and report Busy each time. The first
        /// call with false brings it to 1 and still reports Busy. The second brings it to 0, runs
        /// CheckActiveStateChanged and reports the state mapped from DtmState. A false call at 0
        /// changes nothing but still re-reports that mapped state.
        /// </summary>
        public void SetDtmBusyState(bool isBusy)
        {
            if (isBusy)
            {
                _busyCounter++;
            }
            else
            {
                if (_busyCounter > 0)
                {
                    _busyCounter--;
                    if (_busyCounter == 0)
                    {
                        CheckActiveStateChanged();
                    }
                }
            }

            if (IsBusyCore)
            {
                RaiseDtmStateChanged(DTMStateEnum.Busy);
                return;
            }

            // Maps the local state to the reported one: PreparedForOffline becomes Connected,
            // Online stays Online, PreparedForDelete becomes Offline, and anything else becomes
            // Configured. RaiseDtmStateChanged maps Connected and Online back to the same local
            // states, so reporting does not move the state machine.
            switch (DtmState)
            {
                case DTMStateMachineEnum.PreparedForOffline:
                    RaiseDtmStateChanged(DTMStateEnum.Connected);
                    break;

                case DTMStateMachineEnum.Online:
                    RaiseDtmStateChanged(DTMStateEnum.Online);
                    break;

                case DTMStateMachineEnum.PreparedForDelete:
                    RaiseDtmStateChanged(DTMStateEnum.Offline);
                    break;

                default:
                    RaiseDtmStateChanged(DTMStateEnum.Configured);
                    break;
            }
        }

        /// <summary>
        /// Stores the culture first, because the parameterless overload reads the locale id from
        /// Culture.
        /// </summary>
        public void SetDtmLanguage(CultureInfo culture)
        {
            Culture = culture;
            SetDtmLanguage();
        }

        /// <summary>
        /// Passes the culture's LCID to the DTM. Failures are logged and never rethrown, so a DTM
        /// that rejects the language does not abort the start-up steps that call this.
        /// </summary>
        internal void SetDtmLanguage()
        {
            var localeId = Culture.LCID;

            try
            {
                var logText = (IsBlockDevice ? DtmContainerResources.DTMStateMachine067 : DtmContainerResources.DTMStateMachine054) + DtmContainerResources.BlankString +
                              localeId;
                LogEvent(LogEventTypeEnum.Debug, logText);
                Fdt12XDtmObject.SetLanguage(localeId);
            }
            catch (Exception excep)
            {
                LogEvent(LogEventTypeEnum.Error, excep.Message, excep);
            }
        }

        /// <summary>
        /// Wait events follow the DTM's threading model, so that waits made during offline handling
        /// match how callbacks arrive.
        /// </summary>
        internal DynamicWaitEvent CreateWaitEvent()
        {
            return new DynamicWaitEvent(this.DtmThreadingModel == DTMThreadingModelEnum.sharedThread, false);
        }

        /// <summary>
        /// Replaces the DTM object only while none exists. Otherwise it throws, so a live object is
        /// never overwritten.
        /// </summary>
        internal void SetDtmTestMock(Fdt100.IDtm dtmMock)
        {
            if (Fdt12XDtmObject != null)
            {
                throw new InvalidOperationException(ElveLinResources.InvalidOperationExceptionCannotSetDtmObject);
            }
            Fdt12XDtmObject = dtmMock;
        }

        /// <summary>
        /// Three start paths. With loadDataset and stored data, the DTM is loaded from that data
        /// unless the data was imported but never started. With loadDataset and no data, the DTM is
        /// started as new. Without loadDataset, it is started as new but stops at Initialized when
        /// the device type info has no XML. Steps already passed are skipped by their own state
        /// checks.
        /// </summary>
        protected virtual void StartDtm(bool loadDataset)
        {
            EnterDtmStarting();

            if (loadDataset)
            {
                // A failing read is treated like having no data and falls through to the new-DTM
                // branch below.
                byte[] data = null;
                try
                {
                    data = DtmData.ReadFdt1Dataset();
                }
                catch
                {
					// NOP flow logic
                }
                
                // An empty array is handled the same as null.
                if (data != null && data.Length > 0)
                {
                    // Imported data goes through the full new-DTM sequence up to Configured and is
                    // then handed to InvokeImport, instead of being loaded through persistence.
                    if (DtmData.ImportedButNotStarted)
                    {
                        EnterDtmInitializing();
                        EnterDtmInitialized();
                        EnterDtmConfiguring();
                        EnterDtmConfigured();

                        var exchange = new DTMImportExportData(DtmData.DeviceTypeInfo, DtmId, DtmData.XmlParameterTag, data, DTMImportExportData.DTMExportFormatEnum.dtmImportExport);
                        var importBehavior = new ImportBehavior();
                        InvokeImport(exchange, importBehavior);
                        // Cleared only after InvokeImport returns. If the import throws, the flag
                        // stays set and the next start takes this branch again.
                        DtmData.ImportedButNotStarted = false;
                        return;
                    }
                    else
                    {
                        // Stored data skips InitNew: Load runs in InitializingData, and
                        // Environment is called only afterwards in EnterDtmConfiguringData. In the
                        // new-DTM path, Environment is called before InitNew.
                        EnterDtmInitializingData(data);
                        EnterDtmConfiguringData();
                    }
                }
                else
                {
                    LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMStateMachine056);
                    EnterDtmInitializing();
                    EnterDtmInitialized();
                    EnterDtmConfiguring();
                }
            }
            else
            {
                EnterDtmInitializing();
                EnterDtmInitialized();
                var typeInfo = DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;
                // Type info that is not an ITypeInfoProviderFdt1 does not stop start-up here. Only
                // a provider with empty device type XML stops at Initialized.
                if (typeInfo != null && string.IsNullOrEmpty(typeInfo.XmlDeviceTypeInfo))
                {
                    return;
                }

                EnterDtmConfiguring();
            }

            EnterDtmConfigured();
        }

        /// <summary>
        /// Refuses while busy unless forced. Any connected state (PreparedForOffline or higher in
        /// the enum order) goes offline first with the same force flag. Then the runtime is
        /// disabled, which either asks the DTM to prepare for release or releases it at once.
        /// </summary>
        protected virtual void DisposeDtmRequest(bool force)
        {
            var logText = DtmContainerResources.DTMStateMachine038 + DtmContainerResources.BlankString + force;
            LogEvent(LogEventTypeEnum.Info, logText);
            if (IsBusyCore && !force)
            {
                throw new DTMDisposeException(this, DtmId, DtmContainerResources.DTMStateMachine037);
            }

            if (DtmState >= DTMStateMachineEnum.PreparedForOffline)
            {
                DtmOfflineRequest(force);
            }
            DisableRuntime(force);
        }

        /// <summary>
        /// TryDtm and DisableDtm only act from Configured, so in any other state this reduces to a
        /// forced dispose. Failures in the delete steps are rethrown unless forced.
        /// DisposeDtmRequest always runs with force set.
        /// </summary>
        protected virtual void DeleteAndDisposeDtmRequest(bool force)
        {
            LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMStateMachine039);

            try
            {
                TryDtm();
                DisableDtm();
            }
            catch (Exception)
            {
                if (!force)
                {
                    throw;
                }
            }

            DisposeDtmRequest(true);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing && _waitingForProcessReleasedEvent != null)
            {
                _waitingForProcessReleasedEvent.Dispose();
                _waitingForProcessReleasedEvent = null;
            }
        }

        /// <summary>
        /// Does nothing when already connected or online. Any other state first runs
        /// StartDtm(true), whose steps skip what is already done. GoOnline itself returns unless
        /// start-up has reached Configured.
        /// </summary>
        protected void DtmOnlineRequest(ICommChannelContainer commChannelContainer)
        {
            LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMStateMachine035);
            if (DtmState == DTMStateMachineEnum.PreparedForOffline || DtmState == DTMStateMachineEnum.Online)
            {
                return;
            }

            if (DtmState != DTMStateMachineEnum.Configured)
            {
                StartDtm(true);
            }

            GoOnline(commChannelContainer);
        }

        /// <summary>
        /// Refuses while busy unless forced. The progress start and stop notifications bracket
        /// GoOffline, so listeners see the stop even when it throws.
        /// </summary>
        protected void DtmOfflineRequest(bool force)
        {
            string logText = DtmContainerResources.DTMStateMachine036 + DtmContainerResources.BlankString + force;
            LogEvent(LogEventTypeEnum.Info, logText);
            if (IsBusyCore && !force)
            {
                throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine037);
            }
            try
            {
                OnDtmProgressOperationStarted();
                GoOffline(force);
            }
            finally
            {
                OnDtmProgressOperationStopped();
            }
        }

        /// <summary>
        /// Without a communication error, the new state is stored as ExternalDtmState and mapped to
        /// the local state. OnlineStateError, OnlineBusy and Online map to their local namesakes,
        /// and Connected maps to PreparedForOffline. Other states leave the local state as it is.
        /// With an error, only the event is forwarded.
        /// </summary>
        protected void RaiseDtmStateChanged(DTMStateEnum newState, CommunicationError commError)
        {
            if (commError == null)
            {
                ExternalDtmState = newState;

                switch (newState)
                {
                    case DTMStateEnum.OnlineStateError:
                        ChangeToLocalState(DTMStateMachineEnum.OnlineStateError);
                        break;

                    case DTMStateEnum.OnlineBusy:
                        ChangeToLocalState(DTMStateMachineEnum.OnlineBusy);
                        break;

                    case DTMStateEnum.Online:
                        ChangeToLocalState(DTMStateMachineEnum.Online);
                        break;

                    case DTMStateEnum.Connected:
                        ChangeToLocalState(DTMStateMachineEnum.PreparedForOffline);
                        break;
                }
            }
            ((DTMProxyEvents)Events).OnDtmStateChanged(this, DtmId, newState, commError);
        }

        protected void RaiseDtmStateChanged(DTMStateEnum newState)
        {
            RaiseDtmStateChanged(newState, null);
        }

        /// <summary>
        /// Parses the DTM's info XML, reading the state attribute and an optional error element
        /// into a reported state. Enum names are matched case-insensitively. A missing error code
        /// attribute gives the Undefined description. Any failure, such as a missing state node or
        /// an unknown name, is logged as a warning and no event is raised.
        /// </summary>
        protected void RaiseDtmStateChanged(string dtmInfo)
        {
            try
            {
                var xdoc = new XmlDocument();
                var manager = new XmlNamespaceManager(xdoc.NameTable);
                manager.AddNamespace(ParameterNames.DtmNamespacePrefix, ParameterNames.DtmInfoMinimum);
                manager.AddNamespace(ParameterNames.FdtNamespacePrefix, ParameterNames.FdtInfo);
                xdoc.LoadXml(dtmInfo);

                var stateNode = xdoc.SelectSingleNode(ParameterNames.DtmInfoStateNode, manager);
                var stateAttribute = stateNode.Attributes[ParameterNames.StateAttribute, ParameterNames.FdtInfo];
                var state = (DTMStateEnum)(Enum.Parse(typeof(DTMStateEnum), stateAttribute.Value, true));

                // Example: the DTM reports "connected" while the local state is still Configured,
                // for instance before GoOnline has finished. It is reported as Configured so the
                // local state does not jump to PreparedForOffline.
                if (DtmState <= DTMStateMachineEnum.Configured && state == DTMStateEnum.Connected)
                {
                    state = DTMStateEnum.Configured;
                }

                var commErrorNode = xdoc.SelectSingleNode(ParameterNames.DtmInfoErrorNode, manager);
                CommunicationError commError = null;

                if (commErrorNode != null)
                {
                    var commErrorAttributes = commErrorNode.Attributes;
                    var channel = commErrorAttributes[ParameterNames.ErrorChannelAttr].Value;
                    var errorCode = commErrorAttributes[ParameterNames.ErrorTypeAttr].Value;
                    var communicationErrorType = (CommunicationErrorEnum)(Enum.Parse(typeof(CommunicationErrorEnum), errorCode, true));
                    var errorCodeAttribute = commErrorAttributes[ParameterNames.ComErrorCodeAttr];
                    var description = errorCodeAttribute == null ? ParameterNames.Undefined : errorCodeAttribute.Value;

                    commError = new CommunicationError(communicationErrorType, channel, description);
                }

                RaiseDtmStateChanged(state, commError);
            }
            catch (Exception excep)
            {
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMStateMachine068, excep.Message);
            }
        }

        /// <summary>
        /// Persistence is disposed before the runtime is released. ReleaseRuntime does nothing
        /// unless the state is Prepared.
        /// </summary>
        protected virtual void FinalDispose()
        {
            InvokePersistDispose();
            ReleaseRuntime();
        }

        /// <summary>
        /// Reloads the warning dialog delay from settings, with a default of 5000.
        /// </summary>
        protected void ResetPrepareToReleaseWaitTime()
        {
            _prepareToReleaseWaitTime = Settings.GetSetting(ParameterNames.DtmPreparationWarningDialogDelay, 5000);
        }

        #endregion Other Methods

        #region Private Methods

        /// <summary>
        /// When no version is set, an IDtm2 DTM gets Environment2 with FDT 1.2.1 information and
        /// any other DTM gets Environment. When a version is set, Environment2 is used only for
        /// versions of at least 1.2.1 on an IDtm2 DTM. For example, FdtVersion12 on an IDtm2 DTM
        /// falls back to Environment. A false result from either call throws DTMStartException.
        /// </summary>
        private void CallDtmEnvironment()
        {
            if (FdtVersionToCallEnvironmentFor == null)
            {
                if (Fdt12XDtmObject is Fdt100.IDtm2)
                {
                    LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMStateMachine069);
                    string info = Runtime.Utilities.Fdt1.XmlFunctions.CreateDtmEnvironmentInformationXml(FDTVersion.FdtVersion121);
                    if (((Fdt100.IDtm2)Fdt12XDtmObject).Environment2(this.DtmId, _dtmCallbackTarget, info) == false)
                    {
                        throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine017);
                    }
                }
                else
                {
                    string logMessage = IsBlockDevice ? DtmContainerResources.DTMStateMachine058 : DtmContainerResources.DTMStateMachine043;

                    LogEvent(LogEventTypeEnum.Debug, logMessage);
                    if (Fdt12XDtmObject.Environment(this.DtmId, _dtmCallbackTarget) == false)
                    {
                        throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine013);
                    }
                }
                return;
            }
            if (FdtVersionToCallEnvironmentFor >= FDTVersion.FdtVersion121 && Fdt12XDtmObject is Fdt100.IDtm2)
            {
                LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMStateMachine069);
                string fdtInfo = Runtime.Utilities.Fdt1.XmlFunctions.CreateDtmEnvironmentInformationXml(FdtVersionToCallEnvironmentFor);
                if (((Fdt100.IDtm2)Fdt12XDtmObject).Environment2(this.DtmId, _dtmCallbackTarget, fdtInfo) == false)
                {
                    throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine017);
                }
                return;
            }
            string logMessage2 = this.IsBlockDevice ? DtmContainerResources.DTMStateMachine058 : DtmContainerResources.DTMStateMachine043;
            LogEvent(LogEventTypeEnum.Debug, logMessage2);
            if (Fdt12XDtmObject.Environment(this.DtmId, _dtmCallbackTarget) == false)
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine013);
            }
        }

        /// <summary>
        /// Setting the current state again is a no-op and is not logged. Falling back to Configured
        /// from a later state, such as Online, PreparedForOffline or Prepared, triggers
        /// CheckActiveStateChanged. Moving forward from Configuring to Configured does not.
        /// </summary>
        private void ChangeToLocalState(DTMStateMachineEnum newState)
        {
            if (newState == DtmState)
            {
                return;
            }

            DTMStateMachineEnum oldState = DtmState;
            DtmState = newState;
            if (newState == DTMStateMachineEnum.Configured && oldState > newState)
            {
                CheckActiveStateChanged();
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMStateMachine055 + DtmContainerResources.BlankString + newState);
        }

        /// <summary>
        /// Runs only from Uninitialized. It rebuilds the callback target when ReleaseRuntime has
        /// cleared it, then creates the DTM in a surrogate process, marks the DTM Started and
        /// reports Active. After that it may reroute callbacks through the environment's callback
        /// interceptor.
        /// </summary>
        private void EnterDtmStarting()
        {
            if (DtmState != DTMStateMachineEnum.Uninitialized) return;

            SetDtmProcessId(-1);

            if (_dtmCallbackTarget == null)
            {
                _dtmCallbackTarget = this;
                _dtmEnvironment = NativeUtilities.CreateDtmCallbackSynchronizer(_dtmCallbackTarget);
                if (_dtmEnvironment != null)
                {
                    _dtmCallbackTarget = _dtmEnvironment;
                }
            }

            try
            {
                if (Fdt12XDtmObject == null)
                {
                    // Stays empty when the device type info does not provide a ProgId.
                    var dummyDtmProgId = string.Empty;
                    var deviceTypeInfoProvider = DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;
                    if (deviceTypeInfoProvider != null)
                    {
                        dummyDtmProgId = deviceTypeInfoProvider.DtmProgId;
                    }

                    ((IDtmContainerEnvironmentFdt1)DtmContainerManagerFdt1).FinalDisposeContainers();

                    // CreateDtm also sets _dtmProcess through its out parameter.
                    Fdt12XDtmObject = ((IDtmContainerEnvironmentFdt1)DtmContainerManagerFdt1).SurrogateManager.CreateDtm(dummyDtmProgId, base.SystemTag, out _dtmProcess);
                    // Falls back to -1 when no process was returned.
                    SetDtmProcessId(_dtmProcess?.SurrogateController.ProcessId ?? -1);
                }
            }
            catch (Exception excep)
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine010, excep);
                if (_dtmProcess != null)
                {
                    ((IDtmContainerEnvironmentFdt1)DtmContainerManagerFdt1).SurrogateManager.CleanupDtm(SystemTag);
                    _dtmProcess = null;
                }
                // After cleanup, the COM component is validated before the failure is reported as
                // DTMNotInstalledException.
                ComEnvironmentValidator.ValidateFdt100Component();

                throw new DTMNotInstalledException(this, DtmId, DtmContainerResources.DTMStateMachine010, excep);
            }

            ChangeToLocalState(DTMStateMachineEnum.Started);
            RaiseDtmStateChanged(DTMStateEnum.Active);
            var environment = base.Environment as IEnvironmentFdt1;
            if (environment == null)
            {
                return;
            }
            // The interceptor is released as a COM object in the finally block, whether or not the
            // rerouting succeeds.
            var callbackInterceptor = environment.CallbackInterceptor;
            if (callbackInterceptor == null)
            {
                return;
            }

            try
            {
                // The redirector wraps the current callback target, that is the synchronizer or
                // this.
                var dtmCallbackClientRedirector = callbackInterceptor.GetEnvironment(DtmId, _dtmCallbackTarget);
                callbackInterceptor.SetStatemachine(this);
                // A custom wrapper class from settings is placed in front of the redirector only
                // when it is an ISynchronizer and also an ICustomWrapper. If the created object is
                // not an ISynchronizer, the redirector is used directly. If it is an ISynchronizer
                // without ICustomWrapper, the outgoing interface stays null and the check below
                // falls back to the redirector.
                var fullClassName = Settings.GetSetting(ParameterNames.DtmEnvironmentTag, (string)null);
                if (!String.IsNullOrEmpty(fullClassName))
                {
                    var callbackSynchronizerAdapter = NativeUtilities.CreateDtmCallbackSynchronizerWithCustomWrapper(fullClassName) as ISynchronizer;
                    if (callbackSynchronizerAdapter != null)
                    {
                        callbackSynchronizerAdapter.Init(this);
                        var customWrapper = callbackSynchronizerAdapter as ICustomWrapper;
                        if (customWrapper != null)
                        {
                            customWrapper.Init(dtmCallbackClientRedirector);
                            _dtmCallbackLocalOutgoingInterface = callbackSynchronizerAdapter as IFdtContainer;
                        }
                    }
                    else
                    {
                        _dtmCallbackLocalOutgoingInterface = dtmCallbackClientRedirector;
                    }
                }

                if (_dtmCallbackLocalOutgoingInterface == null && dtmCallbackClientRedirector != null)
                {
                    _dtmCallbackLocalOutgoingInterface = dtmCallbackClientRedirector;
                }

                // CallDtmEnvironment runs later in the Initialized or ConfiguringData step, so the
                // DTM receives the rerouted target.
                if (_dtmCallbackLocalOutgoingInterface != null)
                {
                    _dtmCallbackTarget = _dtmCallbackLocalOutgoingInterface;
                }
            }
            finally
            {
                ComObjectHelper.ReleaseComObject(callbackInterceptor);
            }
        }

        /// <summary>
        /// Runs only from Started and only when FinalDtmState allows Initializing. Persistence is
        /// set up as new, and failures are wrapped in DTMStartException.
        /// </summary>
        private void EnterDtmInitializing()
        {
            if (DtmState != DTMStateMachineEnum.Started)
            {
                return;
            }

            if (FinalDtmState < DTMStateMachineEnum.Initializing) return;

            try
            {
                InvokePersistInitNew();
            }
            catch (Exception excep)
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine011, excep);
            }
            ChangeToLocalState(DTMStateMachineEnum.Initializing);
        }

        /// <summary>
        /// Stored-data counterpart of EnterDtmInitializing. It hands the bytes to persistence
        /// instead of initialising new, so StartDtm's later EnterDtmInitialized and
        /// EnterDtmConfiguring calls do nothing.
        /// </summary>
        private void EnterDtmInitializingData(byte[] data)
        {
            if (DtmState != DTMStateMachineEnum.Started)
            {
                return;
            }

            if (FinalDtmState < DTMStateMachineEnum.InitializingData) return;

            try
            {
                InvokePersistLoad(data);
            }
            catch (Exception excep)
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine012, excep);
            }
            ChangeToLocalState(DTMStateMachineEnum.InitializingData);
        }

        /// <summary>
        /// Gives the DTM its callback environment, then sets the language (only for device types
        /// supporting FDT 1.2.1 or later) and the system GUI label. Any failure is wrapped in
        /// DTMStartException.
        /// </summary>
        private void EnterDtmInitialized()
        {
            if (DtmState != DTMStateMachineEnum.Initializing)
            {
                return;
            }

            if (FinalDtmState < DTMStateMachineEnum.Initialized) return;

            try
            {
                CallDtmEnvironment();
                var version = FDTVersion.FdtVersion121;
                if (DtmData.DeviceTypeInfo.SupportedFDTVersion >= version)
                {
                    SetDtmLanguage();
                }
                SetSystemGuiLabel();
            }
            catch (Exception excep)
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine014, excep);
            }
            ChangeToLocalState(DTMStateMachineEnum.Initialized);
        }

        /// <summary>
        /// Calls InitNew with XML built from the device type info. A false result throws, and that
        /// exception is itself caught and wrapped as the inner exception of the outer
        /// DTMStartException.
        /// </summary>
        private void EnterDtmConfiguring()
        {
            if (DtmState != DTMStateMachineEnum.Initialized)
            {
                return;
            }

            if (FinalDtmState < DTMStateMachineEnum.Configuring) return;

            try
            {
                var deviceInformations = Runtime.Utilities.Fdt1.XmlFunctions.CreateDtmInitXml(DtmData.DeviceTypeInfo);
                var logText = IsBlockDevice ? DtmContainerResources.DTMStateMachine057 : DtmContainerResources.DTMStateMachine044;

                LogEvent(LogEventTypeEnum.Debug, logText);
                if (Fdt12XDtmObject.InitNew(deviceInformations) == false)
                {
                    throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine015);
                }
            }
            catch (Exception excep)
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine016, excep);
            }

            ChangeToLocalState(DTMStateMachineEnum.Configuring);

            // FDT 1.2 device types get the language here, after InitNew. Types at 1.2.1 or later
            // already got it in EnterDtmInitialized, and other versions do not get it in this
            // path.
            if (DtmData.DeviceTypeInfo.SupportedFDTVersion == FDTVersion.FdtVersion12)
            {
                SetDtmLanguage();
            }

            RaiseDtmStateChanged(DTMStateEnum.Configured);
        }

        /// <summary>
        /// Stored-data path from InitializingData to Configuring. Only the environment call is
        /// wrapped in DTMStartException. Language and GUI label are set afterwards with no version
        /// check.
        /// </summary>
        private void EnterDtmConfiguringData()
        {
            if (DtmState != DTMStateMachineEnum.InitializingData)
            {
                return;
            }

            if (FinalDtmState < DTMStateMachineEnum.Configuring) return;

            try
            {
                CallDtmEnvironment();
            }
            catch (Exception excep)
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine018, excep);
            }

            ChangeToLocalState(DTMStateMachineEnum.Configuring);
            SetDtmLanguage();
            SetSystemGuiLabel();
            RaiseDtmStateChanged(DTMStateEnum.Configured);
        }

        /// <summary>
        /// The derived-class hook runs before Config receives the user information XML. A false
        /// result or any exception becomes DTMStartException. The dialog setting is applied after
        /// the state is Configured and outside the try, so a failure there propagates unwrapped.
        /// </summary>
        private void EnterDtmConfigured()
        {
            if (DtmState != DTMStateMachineEnum.Configuring)
            {
                return;
            }

            if (FinalDtmState < DTMStateMachineEnum.Configured) return;

            try
            {
                var deviceDescriptionInfo = Runtime.Utilities.Fdt1.XmlFunctions.CreateFdtUserInformationXml(string.Empty, UserInformation);
                var logText = IsBlockDevice ? DtmContainerResources.DTMStateMachine066 : DtmContainerResources.DTMStateMachine045;

                LogEvent(LogEventTypeEnum.Debug, logText);
                BeforeStateTransitionFromRunningToConfigured();

                if (Fdt12XDtmObject.Config(deviceDescriptionInfo) == false)
                {
                    throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine019);
                }
            }
            catch (Exception excep)
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine020, excep);
            }

            ChangeToLocalState(DTMStateMachineEnum.Configured);

            var hideDialog = Settings.GetSetting(ParameterNames.HideDialog, false);

            var logMessageTag = IsBlockDevice ? DtmContainerResources.DTMStateMachine065 : DtmContainerResources.DTMStateMachine046;
            var logMessage = string.Format(CultureInfo.InvariantCulture, logMessageTag, hideDialog);
            LogEvent(LogEventTypeEnum.Debug, logMessage);
            Fdt12XDtmObject.PrivateDialogEnabled(hideDialog);
        }

        protected abstract void BeforeStateTransitionFromRunningToConfigured();

        /// <summary>
        /// Without force, a failure is logged as an error and rethrown. With force, it is logged as
        /// a warning and disposal continues.
        /// </summary>
        private void DisableRuntime(bool force)
        {
            try
            {
                OnDisableRuntime();
            }
            catch (Exception excep)
            {
                if (force == false)
                {
                    LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine002, excep);
                    throw;
                }
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMStateMachine001, excep.Message);
            }
        }

        /// <summary>
        /// Does nothing without a DTM object. In Configured, Initialized or PreparedForDelete, the
        /// DTM is asked to prepare for release, and release then finishes through
        /// OnPreparedToRelease. In any other state, the state is set to Prepared and released at
        /// once.
        /// </summary>
        private void OnDisableRuntime()
        {
            if (Fdt12XDtmObject == null)
            {
                return;
            }
            var deviceTypeInfoProvider = DtmContainerManagerFdt1 as IDtmContainerEnvironmentFdt1;
            deviceTypeInfoProvider?.OnDtmContainerDisposing((DtmContainerFdt1)this);

            if (DtmState == DTMStateMachineEnum.Configured || DtmState == DTMStateMachineEnum.Initialized || DtmState == DTMStateMachineEnum.PreparedForDelete)
            {
                DisposeRuntime();
            }
            else
            {
                ChangeToLocalState(DTMStateMachineEnum.Prepared);
                FinalDispose();
            }
        }

        /// <summary>
        /// IsDisposing stays true only if PrepareToRelease returned true. A false result or an
        /// exception resets it in the finally block. A false result also notifies the container
        /// manager and throws DTMDisposeException.
        /// </summary>
        private void DisposeRuntime()
        {
            bool dtmLockedOnline = false;

            try
            {
                IsDisposing = true;
                var logText = IsBlockDevice ? DtmContainerResources.DTMStateMachine064 : DtmContainerResources.DTMStateMachine047;

                LogEvent(LogEventTypeEnum.Debug, logText);
                dtmLockedOnline = Fdt12XDtmObject.PrepareToRelease();

                if (dtmLockedOnline == false)
                {
                    LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMStateMachine021);
                    var deviceTypeInfoProvider = DtmContainerManagerFdt1 as IDtmContainerEnvironmentFdt1;
                    deviceTypeInfoProvider?.OnDtmContainerDisposingFailed((DtmContainerFdt1)this);
                    throw new DTMDisposeException(this, DtmId, DtmContainerResources.DTMStateMachine021);
                }
                ChangeToLocalState(DTMStateMachineEnum.Prepared);
            }
            finally
            {
                if (dtmLockedOnline == false)
                {
                    IsDisposing = false;
                }
            }
        }

        /// <summary>
        /// Only acts from Configured. A false PrepareToDelete throws DTMDeleteException directly.
        /// Any other exception is wrapped in one, and existing delete exceptions pass through
        /// unwrapped. Success reports Offline.
        /// </summary>
        private void TryDtm()
        {
            if (DtmState != DTMStateMachineEnum.Configured) return;

            try
            {
                var logText = IsBlockDevice ? DtmContainerResources.DTMStateMachine059 : DtmContainerResources.DTMStateMachine048;
                LogEvent(LogEventTypeEnum.Debug, logText);

                if (Fdt12XDtmObject.PrepareToDelete() == false)
                {
                    throw new DTMDeleteException(this, DtmId, DtmContainerResources.DTMStateMachine025);
                }
            }
            catch (Exception excep)
            {
                if (excep is DTMDeleteException)
                {
                    throw;
                }

                throw new DTMDeleteException(this, DtmId, DtmContainerResources.DTMStateMachine003, excep);
            }
            ChangeToLocalState(DTMStateMachineEnum.PreparedForDelete);
            RaiseDtmStateChanged(DTMStateEnum.Offline);
        }

        /// <summary>
        /// Only runs after TryDtm reached PreparedForDelete. Failures are logged as warnings and
        /// never rethrown.
        /// </summary>
        private void DisableDtm()
        {
            if (DtmState != DTMStateMachineEnum.PreparedForDelete) return;

            try
            {
                OnDisableRuntime();
            }
            catch (Exception excep)
            {
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMStateMachine004, excep.Message);
            }
        }

        /// <summary>
        /// Only acts in Prepared. It fully releases the DTM COM object, the callback synchronizer,
        /// the outgoing interface and the surrogate process. Errors are logged, and the finally
        /// block always returns the state to Uninitialized so a later StartDtm can start over.
        /// </summary>
        private void ReleaseRuntime()
        {
            if (DtmState != DTMStateMachineEnum.Prepared) return;

            try
            {
                LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMStateMachine049);

                ComObjectHelper.FinalReleaseComObject(Fdt12XDtmObject);
                Fdt12XDtmObject = null;
                // Nulling the target makes the next EnterDtmStarting rebuild the callback chain.
                _dtmCallbackTarget = null;
                if (_dtmEnvironment != null)
                {
                    NativeUtilities.ReleaseDtmCallbackSynchronizer(_dtmEnvironment);
                    _dtmEnvironment = null;
                }

                if (_dtmCallbackLocalOutgoingInterface != null)
                {
                    ComObjectHelper.ReleaseComObject(_dtmCallbackLocalOutgoingInterface);
                    _dtmCallbackLocalOutgoingInterface = null;
                }

                if (_dtmProcess != null)
                {
                    ((IDtmContainerEnvironmentFdt1)DtmContainerManagerFdt1).SurrogateManager.CleanupDtm(SystemTag);
                    _dtmProcess = null;
                }

                // Asks COM to unload driver libraries that are no longer in use, after the last
                // references have been dropped (COM, Windows only).
                if (System.Environment.OSVersion.Platform == PlatformID.Win32NT)
                    Ole32WinApi.CoFreeUnusedLibraries();
            }
            catch (Exception excep)
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine005, excep);
            }
            finally
            {
                ChangeToLocalState(DTMStateMachineEnum.Uninitialized);
            }
        }

        /// <summary>
        /// Acts only from Configured, and only when FinalDtmState allows connecting. If attaching
        /// fails, a forced offline is attempted, and if even that throws DTMOfflineRequestException
        /// the state is set to PreparedForOffline. The original exception is then rethrown.
        /// </summary>
        private void GoOnline(ICommChannelContainer commChannelContainer)
        {
            if (DtmState != DTMStateMachineEnum.Configured) return;
            if (FinalDtmState < DTMStateMachineEnum.PreparedForOffline) return;
            try
            {
                AttachCommNetwork(commChannelContainer);
            }
            catch (DTMOnlineRequestException)
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine006);
                try
                {
                    GoOffline(true);
                }
                catch (DTMOfflineRequestException)
                {
                    ChangeToLocalState(DTMStateMachineEnum.PreparedForOffline);
                }
                throw;
            }

            // An online callback that arrives during SetCommunication already moved the state to
            // Online or OnlineBusy, so it must not be pulled back to PreparedForOffline here.
            if (DtmState == DTMStateMachineEnum.OnlineBusy || DtmState == DTMStateMachineEnum.Online)
            {
                return;
            }

            ChangeToLocalState(DTMStateMachineEnum.PreparedForOffline);
            RaiseDtmStateChanged(DTMStateEnum.Connected);
        }

        /// <summary>
        /// A null container selects a different pair of log and timeout messages. On any failure,
        /// the passed channel is disposed, the last used channel is cleared, and the error is
        /// wrapped in DTMOnlineRequestException.
        /// </summary>
        private void AttachCommNetwork(ICommChannelContainer commNetworkContainer)
        {
            if (_commOnlineStateDelay > 0)
            {
                // The event is local and nothing else holds it, so Wait only blocks for the
                // configured delay.
                new DynamicWaitEvent.Win32Event(false).Wait(_commOnlineStateDelay);
            }

            try
            {
                var message = IsBlockDevice ? DtmContainerResources.DTMStateMachine061 : DtmContainerResources.DTMStateMachine051;
                var timeoutMessage = DtmContainerResources.DTMStateMachine027;
                if (commNetworkContainer == null)
                {
                    message = IsBlockDevice ? DtmContainerResources.DTMStateMachine060 : DtmContainerResources.DTMStateMachine050;
                    timeoutMessage = DtmContainerResources.DTMStateMachine026;
                }

                AttachCommNetwork(commNetworkContainer, message, timeoutMessage);
            }
            catch (Exception excep)
            {
                _connectedFromOffline = false;
                if (commNetworkContainer != null)
                {
                    this._lastUsedCommChannel = null;
                    commNetworkContainer.Dispose();
                }
                throw new DTMOnlineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine006, excep);
            }
            finally
            {
                _connectedFromOffline = false;
            }
        }

        /// <summary>
        /// The flag is set around SetCommunication so that callbacks arriving during the call are
        /// accepted by ReleasedFromOffline. Only a true result records the channel as the last used
        /// one.
        /// </summary>
        private void AttachCommNetwork(ICommChannelContainer commNetworkContainer, string logMessage, string timeoutMessage)
        {
            LogEvent(LogEventTypeEnum.Debug, logMessage);
            _connectedFromOffline = true;
            
            var communication = IocContainer.Resolve<IDtmInteropManagerFdt1>(true).GetFdt1Channel(commNetworkContainer, SystemTag);

            var online = Fdt12XDtmObject.SetCommunication(communication);
            _connectedFromOffline = false;

            if (online == false)
            {
                throw new DTMOnlineRequestException(this, DtmId, timeoutMessage);
            }

            this._lastUsedCommChannel = commNetworkContainer;
        }

        /// <summary>
        /// Example: the DTM reports online during SetCommunication while the state is Configured.
        /// The state first moves to PreparedForOffline and Connected is reported, so listeners see
        /// Connected before Online. The state then becomes Online. The Online report is held back
        /// while busy, and SetDtmBusyState reports it once the counter returns to zero.
        /// </summary>
        private void ReleasedFromOffline()
        {
            if (_connectedFromOffline == false && DtmState != DTMStateMachineEnum.PreparedForOffline)
            {
                // This could happen when the online/offline toggling is very fast
                return;
            }

            if (_connectedFromOffline && DtmState < DTMStateMachineEnum.PreparedForOffline)
            {
                ChangeToLocalState(DTMStateMachineEnum.PreparedForOffline);
                RaiseDtmStateChanged(DTMStateEnum.Connected);
            }

            ChangeToLocalState(DTMStateMachineEnum.Online);

            if (IsBusyCore)
            {
                return;
            }

            RaiseDtmStateChanged(DTMStateEnum.Online);
        }

        /// <summary>
        /// Acts only from Online. The Connected report is held back while busy.
        /// </summary>
        private void SetToOffline()
        {
            if (DtmState != DTMStateMachineEnum.Online) return;

            ChangeToLocalState(DTMStateMachineEnum.PreparedForOffline);
            if (IsBusyCore)
            {
                return;
            }

            RaiseDtmStateChanged(DTMStateEnum.Connected);
        }

        /// <summary>
        /// In the first phase, the DTM is asked to prepare, and the code waits for its callback and
        /// then waits a further 100. In the second phase, communication is released and the channel
        /// disposed. Without force, a failure in either phase throws. With force, failures are
        /// logged, the second phase still runs and the channel is still disposed. Either way the
        /// DTM ends in Configured.
        /// </summary>
        private void GoOffline(bool force)
        {
            if (DtmState < DTMStateMachineEnum.PreparedForOffline)
            {
                return;
            }

            try
            {
                // Created before PrepareToReleaseCommunication so that a callback arriving while
                // that call is still running finds an event to set.
                _waitingForProcessReleasedEvent = CreateWaitEvent();

                var logText = IsBlockDevice ? DtmContainerResources.DTMStateMachine062 : DtmContainerResources.DTMStateMachine052;
                LogEvent(LogEventTypeEnum.Debug, logText);

                if (Fdt12XDtmObject.PrepareToReleaseCommunication() == false)
                {
                    throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine029);
                }

                // The wait ends early when the callback sets the event. OnProgress restarts its
                // timeout, so a DTM that keeps reporting progress is not timed out.
                if (_waitingForProcessReleasedEvent.Wait(_dtmRespondTimeout) == false)
                {
                    throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine030);
                }

                // The DTM might still process commnad 
                CreateWaitEvent().Wait(100);

                // Cleared so that later progress or release callbacks find no pending wait.
                _waitingForProcessReleasedEvent = null;

                ChangeToLocalState(DTMStateMachineEnum.PreparedForOffline);
            }
            catch (Exception excep)
            {
                _waitingForProcessReleasedEvent = null;
                if (force == false)
                {
                    throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine009, excep);
                }

                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine032, excep);
            }

            try
            {
                var logText = IsBlockDevice ? DtmContainerResources.DTMStateMachine063 : DtmContainerResources.DTMStateMachine053;
                LogEvent(LogEventTypeEnum.Debug, logText);

                if (Fdt12XDtmObject.ReleaseCommunication() == false)
                {
                    throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine031);
                }

                if (_lastUsedCommChannel != null)
                {
                    _lastUsedCommChannel.Dispose();
                    _lastUsedCommChannel = null;
                }
            }
            catch (Exception excep)
            {        
                _waitingForProcessReleasedEvent = null;
                if (force == false)
                {
                    throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine009, excep);
                }

                if (_lastUsedCommChannel != null)
                {
                    _lastUsedCommChannel.Dispose();
                    _lastUsedCommChannel = null;
                }
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine032, excep);
            }

            // Also reached after forced failures, so the local state always returns to Configured
            // and listeners are told.
            ChangeToLocalState(DTMStateMachineEnum.Configured);
            RaiseDtmStateChanged(DTMStateEnum.Configured);
        }

        #endregion Private Methods
    }

#pragma warning restore CS1591

}
