namespace MelmeNix.DtmRuntime.Fdt1.Project;
using System;
using System.Globalization;
using System.Xml;

using Interop.NativeUtilities;

using Ralronex.Fdt100;

using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.WinApi;

/// <summary>
/// Contains methods that are responsible for the state management
/// of a DTM FDT1.0.
/// </summary>
/// <remarks>
/// Tasks of a DTM state machine
/// - handling of callbacks
/// - state control for a DTM
/// </remarks>
internal abstract class DtmStateMachineFdt1 : DtmPersistenceFdt1, IDTMStatemachineManipulator, IDisposable
{
    private int _prepareToReleaseWaitTime;

    private int _startStopWaitTime;

    /// <summary>
    /// Is the wait time before the communication is set.
    /// </summary>
    private int _releaseCommunicationWaitTime;

    /// <summary>The container callbacks that are handed to the DTM.</summary>
    private IFdtContainer? iFdtContainer1ForDTM;

    /// <summary>The callback synchronizer created for the container callbacks.</summary>
    private IFdtContainer? iFdtContainer1ForDTM2;

    /// <summary>The container callbacks provided by the callback interceptor.</summary>
    private IFdtContainer? iFdtContainer1ForDTM3;

    private ICommChannelContainer? _containerInUse;

    private int _busyCounter;

    private bool _inCreateInstance;

    private DynamicWaitEvent? _prepareToReleaseEvent;

    /// <summary>Initializes a new instance of the <see cref="DtmStateMachineFdt1" /> class.</summary>
    /// <param name="aspects">The object which contains all addon specific services.</param>
    protected DtmStateMachineFdt1(IBaseAspects aspects)
        : base(aspects)
    {
        // By default the start sequence may run through to online with host set. Lowering
        // FinalDtmState stops each step early at its guard.
        FinalDtmState = DTMStateMachineEnum.OnlinePerHostSet;
        FdtVersionToCallEnvironmentFor = null;
        _startStopWaitTime = Settings.GetSetting("StartStopWaitTime", 10000);
        _releaseCommunicationWaitTime = Settings.GetSetting("releaseCommunicationSleep", 0);
        // The container handed to the DTM defaults to this object. It is replaced by a native
        // callback synchronizer when one can be created, and later by interceptor callbacks.
        iFdtContainer1ForDTM = this;
        iFdtContainer1ForDTM2 = NativeUtilities.CreateDtmCallbackSynchronizer(iFdtContainer1ForDTM);
        if (iFdtContainer1ForDTM2 != null)
        {
            iFdtContainer1ForDTM = iFdtContainer1ForDTM2;
        }

        // -1 means no surrogate process is known.
        DtmProcessId = -1;
    }

    internal IFdt1SurrogateController? SurrogateController => _dtmProcess?.SurrogateController;

    /// <summary>
    /// Gets if the DTM is busy, independent of DtmState. The DTM can only be busy if it is ONLINE, but
    /// we don't want to risk any inconsistency.
    /// </summary>
    protected bool IsBusyCore => _busyCounter > 0;

    /// <summary>
    /// The FDT version in which the environment method should be called. This is needed if a DTM calls an FDT2.0 method.
    /// </summary>
    protected FDTVersion? FdtVersionToCallEnvironmentFor { get; set; }

    /// <summary>Gets or sets the global final dtm state.</summary>
    protected DTMStateMachineEnum FinalDtmState { get; set; }

    /// <summary>Gets or sets the model process id.</summary>
    protected int DtmProcessId { get; private set; }

    /// <summary>
    /// Gets or sets the threading model of the associated DTM object.
    /// </summary>
    protected DTMThreadingModelEnum DtmThreadingModel { get; set; }

    /// <summary>
    /// Prepares to be released finally.
    /// </summary>
    /// <param name="systemTag">The system tag of the caller.</param>
    public override void OnPreparedToRelease(string systemTag)
    {
        base.OnPreparedToRelease(systemTag);
        ManipulateStateTo(DTMStateMachineEnum.FinaldisposeRequest);
        // FinalDispose is posted, not called directly, so COM release happens after this DTM
        // callback has returned. ReleaseResources acts only if the state is still
        // FinaldisposeRequest when the posted call runs.
        IocContainer.Resolve<ISynchronizationContext>().Post(FinalDispose);
    }

    /// <summary>
    /// Prepares to be released communication.
    /// </summary>
    /// <param name="systemTag">The system tag of the caller.</param>
    public override void OnPreparedToReleaseCommunication(string systemTag)
    {
        base.OnPreparedToReleaseCommunication(systemTag);
        ManipulateStateTo(DTMStateMachineEnum.OnlinePerHostNotSet);

        // A null event means no GoOffline is waiting, for example when the DTM releases
        // communication on its own.
        if (_prepareToReleaseEvent == null)
        {
            LogEvent(LogEventTypeEnum.Message, DtmContainerResources.DTMStateMachine028);
        }
        else
        {
            _prepareToReleaseEvent.Set();
        }
    }

    /// <summary>
    /// Notifies the progress of an operation.
    /// </summary>
    /// <param name="instanceName">The instance name of the caller.</param>
    /// <param name="systemTag">The system tag of the caller.</param>
    /// <param name="percentageCompleted">The percentage completed.</param>
    /// <param name="canCancel">if set to <c>true</c> cancel is possible for this operation.</param>
    public override void OnProgress(string instanceName, string systemTag, short percentageCompleted, bool canCancel)
    {
        base.OnProgress(instanceName, systemTag, percentageCompleted, canCancel);

        // The field is copied to a local first because GoOffline can set it to null from another
        // path between the check and the call.
        var waitEvent = _prepareToReleaseEvent;
        if (waitEvent != null)
        {
            waitEvent.ResetTimeout();
        }

        // Reset timer that waits till prepareToRelease is called as maximum allowed time.
        if (DtmContainerState == DtmContainerState.DisposeCurrentlyActive)
        {
            ResetPrepareToReleaseWaitTime();
        }
    }

    /// <summary>Called when the online state of the DTM has changed.</summary>
    /// <param name="systemTag">the current systemTag of the DTM.</param>
    /// <param name="onlineState">is the OnlineState.</param>
    public override void OnOnlineStateChanged(string systemTag, bool onlineState)
    {
        base.OnOnlineStateChanged(systemTag, onlineState);

        if (onlineState)
        {
            ResumeCommunicationSynchronized();
        }
        else
        {
            SuspendCommunicationSynchronized();
        }
    }

    /// <summary>
    /// Allows the custom wrapper and the Interlacing DTM to manipulate the state machine state.
    /// </summary>
    /// <param name="finalDtmState">the final target state.</param>
    public void ManipulateStateTo(DTMStateMachineEnum finalDtmState)
    {
        SetState(finalDtmState);
    }

    /// <summary>
    /// Disposes the prepare to release wait event.
    /// </summary>
    public void Dispose()
    {
        _prepareToReleaseEvent?.Dispose();
    }

    /// <summary>
    /// Sets the busy state of the DTM.
    /// </summary>
    /// <param name="busy">if set to <c>true</c> [busy].</param>
    public void SetDtmBusyState(bool busy)
    {
        if (busy)
        {
            _busyCounter++;
        }
        else
        {
            // Extra "not busy" calls do nothing and cannot push the counter below zero. The busy
            // state is counted, so N busy calls need N matching calls before the DTM is reported
            // idle again.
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
        }
        else
        {
            // When not busy, the externally visible state is derived from the internal one. Every
            // state that is not online or idle is reported as Configured.
            switch (DtmState)
            {
                case DTMStateMachineEnum.OnlinePerHostNotSet:
                    RaiseDtmStateChanged(DTMStateEnum.OnlinePerHostNotSet);
                    break;
                case DTMStateMachineEnum.OnlinePerHostSet:
                    RaiseDtmStateChanged(DTMStateEnum.OnlinePerHostSet);
                    break;
                case DTMStateMachineEnum.Idle:
                    RaiseDtmStateChanged(DTMStateEnum.Created);
                    break;
                default:
                    RaiseDtmStateChanged(DTMStateEnum.Configured);
                    break;
            }
        }
    }

    /// <summary>
    /// Informs the state machine about the used language
    /// </summary>
    /// <param name="culture">The current culture</param>
    public void SetDtmLanguage(CultureInfo culture)
    {
        Culture = culture;
        SetDtmLanguage();
    }

    /// <summary>
    /// Sets the language of the DTM. Used to set the language to the DTM.
    /// </summary>
    internal void SetDtmLanguage()
    {
        var value = Culture.LCID;
        try
        {
            var text = (IsBlockDevice ? DtmContainerResources.DTMStateMachine067 : DtmContainerResources.DTMStateMachine054) +
                       DtmContainerResources.BlankString + value;
            LogEvent(LogEventTypeEnum.Message, text);

            Fdt12XDtmObject.SetLanguage(value);
        }
        catch (Exception ex)
        {
            LogEvent(LogEventTypeEnum.Error, ex.Message, ex);
        }
    }

    /// <summary>
    /// Creates a wait event which is compatible with the DTM's thread apartment model.
    /// </summary>
    internal DynamicWaitEvent CreateWaitEvent()
    {
        return new DynamicWaitEvent(DtmThreadingModel == DTMThreadingModelEnum.SingleThreadApartment, false);
    }

    /// <summary>
    /// Sets the dtm test mock. Is only used for DTMs that are needed for unit tests. Can
    /// be used to replace internally used methods that involve COM communication.
    /// </summary>
    /// <param name="dtm">The dtm.</param>
    /// <exception cref="System.InvalidOperationException">is thrown if the DTM object is already set.</exception>
    internal void SetDtmTestMock(Ralronex.Fdt100.IDtm dtm)
    {
        if (Fdt12XDtmObject != null)
        {
            throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionCannotSetDtmObject);
        }

        Fdt1Dtm = dtm;
    }

    /// <summary>
    /// Starts the Dtm.
    /// </summary>
    /// <param name="importData">if set to true import the data.</param>
    protected virtual void StartDtm(bool importData)
    {
        // Each start step checks the current state and FinalDtmState and returns without doing
        // anything when it does not apply. The whole sequence can therefore be called again, and
        // only the missing steps run.
        PrepareDtmObject();

        if (importData)
        {
            byte[]? data = null;
            try
            {
                // A failed read is treated like an empty dataset: the DTM is initialised as new
                // instead of loaded.
                data = DtmData.ReadFdt1Dataset();
            }
            catch
            {
                // ignored
            }

            if (data is { Length: > 0 })
            {
                // Imported data that has not been started yet goes through the InitNew and Config
                // path and then InvokeImport, not through Load. The flag is cleared so the next
                // start loads normally.
                if (DtmData.ImportedButNotStarted)
                {
                    InitConfigState();
                    ConfigureDataValues();
                    PrepareConfigState();
                    ConfigConfigState();

                    var importExportData = new DTMImportExportData(DtmData.DeviceTypeInfo,
                                                                   DtmId,
                                                                   DtmData.XmlParameterTag,
                                                                   data,
                                                                   DTMImportExportData.DTMExportFormatEnum.dtmImportExport);
                    ImportBehavior behavior = new();
                    InvokeImport(importExportData, behavior);
                    DtmData.ImportedButNotStarted = false;
                    return;
                }

                LoadData(data);
                LoadConfigState();
            }
            else
            {
                LogEvent(LogEventTypeEnum.Message, DtmContainerResources.DTMStateMachine056);
                InitConfigState();
                ConfigureDataValues();
                PrepareConfigState();
            }
        }
        else
        {
            InitConfigState();
            ConfigureDataValues();

            // When the type info provider has no device type XML, the sequence stops after
            // ConfigureDataValues, because InitNew would need that XML.
            if (DtmData.DeviceTypeInfo is ITypeInfoProviderFdt1 xml && string.IsNullOrEmpty(xml.XmlDeviceTypeInfo))
            {
                return;
            }

            PrepareConfigState();
        }

        ConfigConfigState();
    }

    /// <summary>
    /// Disposes the Dtm.
    /// </summary>
    /// <param name="force">if set to true force the Dtm to be disposed.</param>
    protected virtual void DisposeDtmRequest(bool force)
    {
        var text = DtmContainerResources.DTMStateMachine038 + DtmContainerResources.BlankString + force;
        LogEvent(LogEventTypeEnum.Support, text);

        // Without force, a busy DTM cannot be disposed. With force, busy is ignored.
        if (IsBusyCore && !force)
        {
            throw new DTMDisposeException(this, DtmId, DtmContainerResources.DTMStateMachine037);
        }

        // An online DTM must go offline before the configuration can be released.
        if (DtmState >= DTMStateMachineEnum.OnlinePerHostNotSet)
        {
            DtmOfflineRequest(force);
        }

        // Must run before ReleaseConfigState: DTMs that were never configured are marked for final
        // dispose here, because ReleaseConfigState only handles configured states.
        FreeResources();
        ReleaseConfigState(force);
    }

    /// <summary>
    /// Deletes and disposes the Dtm request.
    /// </summary>
    /// <param name="force">if set to true force the Dtm to be disposed.</param>
    protected virtual void DeleteAndDisposeDtmRequest(bool force)
    {
        LogEvent(LogEventTypeEnum.Support, DtmContainerResources.DTMStateMachine039);
        try
        {
            PrepareGuiDelete();
            OfflineConfigState();
        }
        catch (Exception)
        {
            // With force, failures of the delete preparation are ignored and disposal goes ahead.
            if (!force)
            {
                throw;
            }
        }

        // Disposal is always forced here, so a busy DTM or a failed release does not stop
        // deletion.
        DisposeDtmRequest(true);
    }

    /// <summary>
    /// Releases unmanaged and - optionally - managed resources.
    /// </summary>
    /// <param name="disposing">
    ///     <c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged
    ///     resources.
    /// </param>
    protected virtual void Dispose(bool disposing)
    {
        if (!disposing)
        {
            return;
        }

        if (_prepareToReleaseEvent != null)
        {
            _prepareToReleaseEvent.Dispose();
            _prepareToReleaseEvent = null;
        }
    }

    /// <summary>
    /// Go DTM online.
    /// </summary>
    /// <param name="channel">The interface proxy to be used for online communication.</param>
    protected void DtmOnlineRequest(ICommChannelContainer? channel)
    {
        LogEvent(LogEventTypeEnum.Support, DtmContainerResources.DTMStateMachine035);

        if (DtmState is DTMStateMachineEnum.OnlinePerHostNotSet or DTMStateMachineEnum.OnlinePerHostSet)
        {
            return;
        }

        if (DtmState != DTMStateMachineEnum.PrivateDialogSetEnabled)
        {
            StartDtm(true);
        }

        GoOnline(channel);
    }

    /// <summary>
    /// Offlines the dtm request.
    /// </summary>
    /// <param name="force">if set to true force true.</param>
    protected void DtmOfflineRequest(bool force)
    {
        var text = DtmContainerResources.DTMStateMachine036 + DtmContainerResources.BlankString + force;
        LogEvent(LogEventTypeEnum.Support, text);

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

    /// <summary>Raises the dtm state changed.</summary>
    /// <param name="finalDtmState">The final DTM state.</param>
    /// <param name="communicationError">The DTM communication error. Is null if no error occurs.</param>
    protected void RaiseDtmStateChanged(DTMStateEnum finalDtmState, CommunicationError? communicationError)
    {
        if (communicationError == null)
        {
            // Only reports without a communication error update ExternalDtmState and the internal
            // state. Error reports are passed to the events only.
            ExternalDtmState = finalDtmState;
            switch (finalDtmState)
            {
                case DTMStateEnum.OnlinePerThirdPartyToolNotSet:
                    SetState(DTMStateMachineEnum.OnlinePerThirdPartyToolNotSet);
                    break;
                case DTMStateEnum.OnlinePerHostSetSuspended:
                    SetState(DTMStateMachineEnum.OnlinePerHostSetSuspend);
                    break;
                case DTMStateEnum.OnlinePerHostSet:
                    SetState(DTMStateMachineEnum.OnlinePerHostSet);
                    break;
                case DTMStateEnum.OnlinePerHostNotSet:
                    SetState(DTMStateMachineEnum.OnlinePerHostNotSet);
                    break;
            }
        }

        ((DTMProxyEvents)Events).OnDtmStateChanged(this, DtmId, finalDtmState, communicationError);
    }

    /// <summary>
    /// Raises the dtm state changed.
    /// </summary>
    /// <param name="finalDtmState">The final DTM state.</param>
    protected void RaiseDtmStateChanged(DTMStateEnum finalDtmState)
    {
        RaiseDtmStateChanged(finalDtmState, null);
    }

    /// <summary>
    /// Raises the DTM state changed by parsing the raw xml string.
    /// </summary>
    /// <param name="rawXml">The xml.</param>
    protected void RaiseDtmStateChanged(string rawXml)
    {
        try
        {
            var document = new XmlDocument();
            var namespaceManager = new XmlNamespaceManager(document.NameTable);
            namespaceManager.AddNamespace("ns", "http://www.FDT-JIG.org/XMLSchema/FDT");
            namespaceManager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");
            document.LoadXml(rawXml);
            // The State attribute is read in the XML schema instance namespace, unqualified, or in
            // the FDT namespace. A missing node or attribute throws, and is logged as a warning below.
            var stateAttributes = document.SelectSingleNode("/ns:DTM/ns:DTMStateChangeValue", namespaceManager).Attributes;
            var xmlAttribute = stateAttributes["State", "http://www.w3.org/2001/XMLSchema-instance"]
                               ?? stateAttributes["State"]
                               ?? stateAttributes["State", "http://www.FDT-JIG.org/XMLSchema/FDT"];
            var dtmStateEnum = (DTMStateEnum)Enum
                                             .Parse(typeof(DTMStateEnum),
                                                    xmlAttribute.Value, true);

            // Before the DTM is online, an OnlinePerHostNotSet report is turned into Configured,
            // so a DTM that reports this state early does not move the state machine online.
            if (DtmState <= DTMStateMachineEnum.PrivateDialogSetEnabled && dtmStateEnum == DTMStateEnum.OnlinePerHostNotSet)
            {
                dtmStateEnum = DTMStateEnum.Configured;
            }

            var xmlNode = document.SelectSingleNode("/ns:DTM/ns:DTMStateChangeValue/ns:communicationError", namespaceManager);
            CommunicationError? communicationError = null;
            if (xmlNode != null)
            {
                var attributes = xmlNode.Attributes;
                var value = attributes["error"].Value;
                var value2 = attributes["source"].Value;
                var communicationErrorEnum = (CommunicationErrorEnum)Enum
                                                                     .Parse(typeof(CommunicationErrorEnum),
                                                                            value2, true);

                var xmlAttribute2 = attributes["nativeStatusCode"];
                // nativeStatusCode is optional. When it is absent, the library's "unknown" code is
                // used.
                var nativeStatusCode = xmlAttribute2?.Value ?? XmlFunctions.CommNativeStatusCodeUnknown;
                communicationError = new CommunicationError(communicationErrorEnum, value, nativeStatusCode);
            }

            RaiseDtmStateChanged(dtmStateEnum, communicationError);
        }
        catch (Exception ex)
        {
            LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMStateMachine068, ex.Message);
        }
    }

    /// <summary>
    /// Finals the dispose.
    /// </summary>
    protected virtual void FinalDispose()
    {
        ReleaseResources();
    }

    /// <summary>
    /// Resets the prepare to release wait time from settings.
    /// </summary>
    protected void ResetPrepareToReleaseWaitTime()
    {
        _prepareToReleaseWaitTime = Settings.GetSetting("prepareToReleaseTimeout", 5000);
    }

    /// <summary>Sets the environment and initializes all global informations.</summary>
    /// <exception cref="DTMStartException">Occurs if setting the environment failed.</exception>
    private void DoSetEnvironment()
    {
        // With no version requested, Environment2 is used whenever the DTM implements IDtm2,
        // announced as version 1.2.1. Otherwise the plain FDT1 Environment call is used.
        if (FdtVersionToCallEnvironmentFor == null)
        {
            if (Fdt12XDtmObject is IDtm2 dtm2)
            {
                LogEvent(LogEventTypeEnum.Message, DtmContainerResources.DTMStateMachine069);
                var dtmRequestInfo = XmlFunctions.CreateDtmEnvironmentInformationXml(FDTVersion.FdtVersion121);
                var environment2 = dtm2.Environment2(DtmId, iFdtContainer1ForDTM, dtmRequestInfo);
                if (!environment2)
                {
                    throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine017);
                }
            }
            else
            {
                var text = IsBlockDevice
                    ? DtmContainerResources.DTMStateMachine058
                    : DtmContainerResources.DTMStateMachine043;
                LogEvent(LogEventTypeEnum.Message, text);
                if (!Fdt12XDtmObject.Environment(DtmId, iFdtContainer1ForDTM))
                {
                    throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine013);
                }
            }
        }
        else if (FdtVersionToCallEnvironmentFor >= FDTVersion.FdtVersion121 && Fdt12XDtmObject is IDtm2 dtm3)
        {
            LogEvent(LogEventTypeEnum.Message, DtmContainerResources.DTMStateMachine069);
            var dtmRequestInfo = XmlFunctions.CreateDtmEnvironmentInformationXml(FdtVersionToCallEnvironmentFor);
            var environment2 = dtm3.Environment2(DtmId, iFdtContainer1ForDTM, dtmRequestInfo);
            if (!environment2)
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine017);
            }
        }
        else
        {
            var text = IsBlockDevice
                ? DtmContainerResources.DTMStateMachine058
                : DtmContainerResources.DTMStateMachine043;
            LogEvent(LogEventTypeEnum.Message, text);
            if (!Fdt12XDtmObject.Environment(DtmId, iFdtContainer1ForDTM))
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine013);
            }
        }
    }

    /// <summary>Sets the state.</summary>
    /// <param name="state">The state.</param>
    private void SetState(DTMStateMachineEnum state)
    {
        // Setting the current state again is a no-op, so there is no log entry and no active-state
        // check.
        if (state == DtmState)
        {
            return;
        }

        var dtmState = DtmState;
        DtmState = state;

        // CheckActiveStateChanged runs only when the state falls back to PrivateDialogSetEnabled
        // from a higher (online) state. Moving up to it from the configuration steps does not
        // trigger it.
        if (state == DTMStateMachineEnum.PrivateDialogSetEnabled && (int)dtmState > (int)state)
        {
            CheckActiveStateChanged();
        }

        LogEvent(LogEventTypeEnum.Message, DtmContainerResources.DTMStateMachine055 + DtmContainerResources.BlankString + state);
    }

    /// <summary>
    /// Creates the DTM object and initializes the state machine.
    /// </summary>
    private void PrepareDtmObject()
    {
        // Only a DTM in the Uninitialized state is created. Any other state means the object
        // already exists.
        if (DtmState != DTMStateMachineEnum.Uninitialized)
        {
            return;
        }

        DtmProcessId = -1;

        try
        {
            if (Fdt12XDtmObject == null)
            {
                var typeInfo = DtmData.DeviceTypeInfo;
                var text = string.Empty;

                if (typeInfo is ITypeInfoProviderFdt1 provider)
                {
                    text = provider.DtmProgId;
                }

                // Containers that are waiting for final dispose are released before a new DTM
                // process is created.
                DtmContainerManagerFdt1.FinalDisposeContainers();
                Fdt1Dtm = DtmContainerManagerFdt1.SurrogateManager.CreateDtm(
                    text, SystemTag, out _dtmProcess);
                DtmProcessId = _dtmProcess?.SurrogateController.ProcessId ?? -1;
            }
        }
        catch (Exception ex)
        {
            LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine010, ex);

            // A surrogate process that was started before the failure is cleaned up, so a failed
            // start leaves no process behind.
            if (_dtmProcess != null)
            {
                DtmContainerManagerFdt1.SurrogateManager.CleanupDtm(SystemTag);
                _dtmProcess = null;
            }

            // Checked before the exception below is thrown; the exception that reports the DTM as
            // not installed follows.
            ComEnvironmentValidator.ValidateFdt100Component();

            throw new DTMNotInstalledException(this, DtmId, DtmContainerResources.DTMStateMachine010, ex);
        }

        SetState(DTMStateMachineEnum.InitPending);
        RaiseDtmStateChanged(DTMStateEnum.Loaded);

        if (Environment is not IEnvironmentFdt1 environmentFdt1)
        {
            return;
        }

        var callbackInterceptor = environmentFdt1.CallbackInterceptor;
        if (callbackInterceptor == null)
        {
            return;
        }

        try
        {
            GetOrCreateContainerCallbacks(callbackInterceptor);
        }
        finally
        {
            // The interceptor is always released after use, even if fetching the callbacks fails.
            ComObjectHelper.ReleaseComObject(callbackInterceptor);
        }
    }

    /// <summary>
    /// Retrieves the container callbacks from the environment callback interceptor, optionally wraps
    /// them with a synchronisation context, and uses the result for subsequent <c>IDtm.Environment</c> calls.
    /// </summary>
    /// <param name="callbackInterceptor">The callback interceptor obtained from the DTM environment interface.</param>
    private void GetOrCreateContainerCallbacks(IDTMCallbackInterceptor callbackInterceptor)
    {
        var environment = callbackInterceptor.GetEnvironment(DtmId, iFdtContainer1ForDTM);

        callbackInterceptor.SetStatemachine(this);

        // A custom synchronisation wrapper is used only when configured. If the wrapper is not
        // ISynchronizer, the interceptor's callbacks are used as they are.
        var synchronizationContextProgId = Settings.GetSetting<string>("synchronisationContextProgID", null);
        if (!string.IsNullOrEmpty(synchronizationContextProgId))
        {
            if (NativeUtilities.CreateDtmCallbackSynchronizerWithCustomWrapper(
                    synchronizationContextProgId) is ISynchronizer wrapper)
            {
                wrapper.Init(this);
                if (wrapper is ICustomWrapper customWrapper)
                {
                    customWrapper.Init(environment);
                    iFdtContainer1ForDTM3 = wrapper as IFdtContainer;
                }
            }
            else
            {
                iFdtContainer1ForDTM3 = environment;
            }
        }

        // Also covers the case where the wrapper was created but is not ICustomWrapper or
        // IFdtContainer.
        if (iFdtContainer1ForDTM3 == null && environment != null)
        {
            iFdtContainer1ForDTM3 = environment;
        }

        if (iFdtContainer1ForDTM3 != null)
        {
            iFdtContainer1ForDTM = iFdtContainer1ForDTM3;
        }
    }

    /// <summary>
    /// Initializes the config state.
    /// </summary>
    private void InitConfigState()
    {
        if (DtmState != DTMStateMachineEnum.InitPending)
        {
            return;
        }

        if (FinalDtmState < DTMStateMachineEnum.InitCalled)
        {
            return;
        }

        try
        {
            InvokePersistInitNew();
        }
        catch (Exception ex)
        {
            throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine011, ex);
        }

        SetState(DTMStateMachineEnum.InitCalled);
    }

    /// <summary>
    /// Loads the config state.
    /// </summary>
    /// <param name="data">The persisting data.</param>
    private void LoadData(byte[]? data)
    {
        if (DtmState != DTMStateMachineEnum.InitPending)
        {
            return;
        }

        if (FinalDtmState < DTMStateMachineEnum.LoadCalled)
        {
            return;
        }

        try
        {
            InvokePersistLoad(data);
        }
        catch (Exception ex)
        {
            throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine012, ex);
        }

        SetState(DTMStateMachineEnum.LoadCalled);
    }

    /// <summary>
    /// Prepares the data values.
    /// </summary>
    private void ConfigureDataValues()
    {
        if (DtmState != DTMStateMachineEnum.InitCalled)
        {
            return;
        }

        if (FinalDtmState < DTMStateMachineEnum.ConfigValuesAvailable)
        {
            return;
        }

        try
        {
            DoSetEnvironment();

            var supportedFDTVersion = FDTVersion.FdtVersion121;

            // For version 1.2.1 and later the language is set before InitNew. For version 1.2 it
            // is set after InitNew in PrepareConfigState.
            if (DtmData.DeviceTypeInfo.SupportedFDTVersion >= supportedFDTVersion)
            {
                SetDtmLanguage();
            }

            SetSystemGuiLabel();
        }
        catch (Exception ex)
        {
            throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine014, ex);
        }

        SetState(DTMStateMachineEnum.ConfigValuesAvailable);
    }

    /// <summary>
    /// Prepares the config state.
    /// </summary>
    private void PrepareConfigState()
    {
        if (DtmState != DTMStateMachineEnum.ConfigValuesAvailable)
        {
            return;
        }

        if (FinalDtmState < DTMStateMachineEnum.ConfigCalled)
        {
            return;
        }

        try
        {
            var dtmInitXml = XmlFunctions.CreateDtmInitXml(DtmData.DeviceTypeInfo);
            var text = IsBlockDevice ? DtmContainerResources.DTMStateMachine057 : DtmContainerResources.DTMStateMachine044;
            LogEvent(LogEventTypeEnum.Message, text);
            if (!Fdt12XDtmObject.InitNew(dtmInitXml))
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine015);
            }
        }
        catch (Exception ex)
        {
            throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine016, ex);
        }

        SetState(DTMStateMachineEnum.ConfigCalled);

        if (DtmData.DeviceTypeInfo.SupportedFDTVersion == FDTVersion.FdtVersion12)
        {
            SetDtmLanguage();
        }

        RaiseDtmStateChanged(DTMStateEnum.Configured);
    }

    /// <summary>
    /// Configs the state.
    /// </summary>
    private void LoadConfigState()
    {
        if (DtmState != DTMStateMachineEnum.LoadCalled)
        {
            return;
        }

        if (FinalDtmState < DTMStateMachineEnum.ConfigCalled)
        {
            return;
        }

        try
        {
            DoSetEnvironment();
        }
        catch (Exception ex)
        {
            throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine018, ex);
        }

        SetState(DTMStateMachineEnum.ConfigCalled);

        SetDtmLanguage();

        SetSystemGuiLabel();

        RaiseDtmStateChanged(DTMStateEnum.Configured);
    }

    /// <summary>
    /// Configs the state.
    /// </summary>
    private void ConfigConfigState()
    {
        if (DtmState != DTMStateMachineEnum.ConfigCalled)
        {
            return;
        }

        if (FinalDtmState < DTMStateMachineEnum.PrivateDialogSetEnabled)
        {
            return;
        }

        bool enabled;
        string text;
        string text2;
        try
        {
            var dtmUserInformationXml =
                XmlFunctions.CreateFdtUserInformationXml(string.Empty, UserInformation);
            var text3 = IsBlockDevice ? DtmContainerResources.DTMStateMachine066 : DtmContainerResources.DTMStateMachine045;
            LogEvent(LogEventTypeEnum.Message, text3);

            // Called before Config; its effect is defined by the derived class.
            BeforeStateTransitionFromRunningToConfigured();

            if (!Fdt12XDtmObject.Config(dtmUserInformationXml))
            {
                throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine019);
            }
        }
        catch (Exception ex2)
        {
            throw new DTMStartException(this, DtmId, DtmContainerResources.DTMStateMachine020, ex2);
        }

        SetState(DTMStateMachineEnum.PrivateDialogSetEnabled);

        // The private dialog setting is applied after the state change, so a failure here does not
        // undo the configured state.
        enabled = Settings.GetSetting("isPrivateDialogEnabled", false);
        text = IsBlockDevice ? DtmContainerResources.DTMStateMachine065 : DtmContainerResources.DTMStateMachine046;
        text2 = string.Format(CultureInfo.InvariantCulture, text, enabled);
        LogEvent(LogEventTypeEnum.Message, text2);
        Fdt12XDtmObject.PrivateDialogEnabled(enabled);
    }

    /// <summary>
    /// Releases the config state.
    /// </summary>
    /// <param name="force">if set to <c>true</c> [force].</param>
    private void ReleaseConfigState(bool force)
    {
        // Only configured states hold data that must be released. Never-configured DTMs are
        // handled by FreeResources.
        if (DtmState != DTMStateMachineEnum.PrivateDialogSetEnabled && DtmState != DTMStateMachineEnum.ConfigValuesAvailable &&
            DtmState != DTMStateMachineEnum.ConfigCalled)
        {
            return;
        }

        try
        {
            ClearPersistenceDirectory();
        }
        catch (Exception ex)
        {
            if (!force)
            {
                LogEvent(
                    LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine002, ex);
                throw;
            }

            LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMStateMachine001, ex.Message);
        }
    }

    /// <summary>
    /// Clears the persistence directory.
    /// </summary>
    private void ClearPersistenceDirectory()
    {
        if (Fdt12XDtmObject == null)
        {
            return;
        }

        var text = IsBlockDevice
            ? DtmContainerResources.DTMStateMachine064
            : DtmContainerResources.DTMStateMachine047;
        LogEvent(LogEventTypeEnum.Message, text);
        // The manager is told before PrepareToRelease and told again if the DTM refuses, so it can
        // roll back.
        DtmContainerManagerFdt1?.OnDtmContainerDisposing((DtmContainerFdt1)this);
        var flag = false;
        try
        {
            IsDisposing = true;
            flag = Fdt12XDtmObject.PrepareToRelease();
            if (!flag)
            {
                LogEvent(LogEventTypeEnum.Message, DtmContainerResources.DTMStateMachine021);
                DtmContainerManagerFdt1?.OnDtmContainerDisposingFailed((DtmContainerFdt1)this);
                throw new DTMDisposeException(this, DtmId, DtmContainerResources.DTMStateMachine021);
            }
        }
        finally
        {
            // IsDisposing stays true only when the DTM accepted PrepareToRelease. The DTM may then
            // call OnPreparedToRelease, which triggers FinalDispose.
            if (!flag)
            {
                IsDisposing = false;
            }
        }

        InvokePersistDispose();

        SetState(DTMStateMachineEnum.FinaldisposeRequest);
    }

    /// <summary>
    /// Prepares the DTM for deletion.
    /// </summary>
    private void PrepareGuiDelete()
    {
        if (DtmState != DTMStateMachineEnum.PrivateDialogSetEnabled)
        {
            return;
        }

        try
        {
            var text = IsBlockDevice ? DtmContainerResources.DTMStateMachine059 : DtmContainerResources.DTMStateMachine048;
            LogEvent(LogEventTypeEnum.Message, text);
            // A refused PrepareToDelete is thrown as it is. Other errors are wrapped, so callers
            // only see DTMDeleteException.
            if (!Fdt12XDtmObject.PrepareToDelete())
            {
                throw new DTMDeleteException(this, DtmId, DtmContainerResources.DTMStateMachine025);
            }
        }
        catch (Exception ex)
        {
            if (ex is DTMDeleteException)
            {
                throw;
            }

            throw new DTMDeleteException(this, DtmId, DtmContainerResources.DTMStateMachine003, ex);
        }

        SetState(DTMStateMachineEnum.Idle);
        RaiseDtmStateChanged(DTMStateEnum.Created);
    }

    /// <summary>
    /// Offlines the config state.
    /// </summary>
    private void OfflineConfigState()
    {
        if (DtmState != DTMStateMachineEnum.Idle)
        {
            return;
        }

        try
        {
            ClearPersistenceDirectory();
        }
        catch (Exception ex)
        {
            LogEvent(
                LogEventTypeEnum.Warning, DtmContainerResources.DTMStateMachine004, ex.Message);
        }
    }

    /// <summary>
    /// Marks a DTM that was not configured yet for the final dispose.
    /// </summary>
    private void FreeResources()
    {
        if (DtmState is DTMStateMachineEnum.InitPending or DTMStateMachineEnum.InitCalled or DTMStateMachineEnum.LoadCalled)
        {
            SetState(DTMStateMachineEnum.FinaldisposeRequest);
        }
    }

    /// <summary>
    /// Frees all unused resources.
    /// </summary>
    private void ReleaseResources()
    {
        // Releasing runs only once per dispose request. The finally block resets the state to
        // Uninitialized, so a later start creates a new DTM.
        if (DtmState != DTMStateMachineEnum.FinaldisposeRequest)
        {
            return;
        }

        try
        {
            LogEvent(LogEventTypeEnum.Message, DtmContainerResources.DTMStateMachine049);

            // The DTM is released first, then the callback objects handed to it, then its
            // surrogate process.
            ComObjectHelper.FinalReleaseComObject(Fdt1Dtm);
            Fdt1Dtm = null;

            iFdtContainer1ForDTM = null;

            if (iFdtContainer1ForDTM2 != null)
            {
                NativeUtilities.ReleaseDtmCallbackSynchronizer(iFdtContainer1ForDTM2);

                iFdtContainer1ForDTM2 = null;
            }

            if (iFdtContainer1ForDTM3 != null)
            {
                ComObjectHelper.ReleaseComObject(iFdtContainer1ForDTM3);
                iFdtContainer1ForDTM3 = null;
            }

            if (_dtmProcess != null)
            {
                DtmContainerManagerFdt1.SurrogateManager.CleanupDtm(SystemTag);
                _dtmProcess = null;
            }

            // Lets COM unload in-process server DLLs that are no longer used after the DTM has
            // been released.
            Ole32WinApi.CoFreeUnusedLibraries();
        }
        catch (Exception ex)
        {
            LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine005, ex);
        }
        finally
        {
            SetState(DTMStateMachineEnum.Uninitialized);
        }
    }

    private void GoOnline(ICommChannelContainer? container)
    {
        // Going online requires the DTM to be fully configured (private dialog set), and requires
        // FinalDtmState to allow it.
        if (DtmState != DTMStateMachineEnum.PrivateDialogSetEnabled)
        {
            return;
        }

        if (FinalDtmState < DTMStateMachineEnum.OnlinePerHostNotSet)
        {
            return;
        }

        try
        {
            DoSetCommunication(container);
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
                // If even the forced offline throws, the state is set to online without host set
                // so that a later offline request still tries to release.
                SetState(DTMStateMachineEnum.OnlinePerHostNotSet);
            }

            throw;
        }

        // The DTM may already have called OnOnlineStateChanged(true) during SetCommunication. In
        // that case the state it reached is kept and not downgraded.
        if (DtmState == DTMStateMachineEnum.OnlinePerHostSetSuspend ||
            DtmState == DTMStateMachineEnum.OnlinePerHostSet)
        {
            return;
        }

        SetState(DTMStateMachineEnum.OnlinePerHostNotSet);
        RaiseDtmStateChanged(DTMStateEnum.OnlinePerHostNotSet);
    }

    /// <summary>
    /// Sets the communication channel of the DTM.
    /// </summary>
    /// <param name="container">The container instance of the comm channel.</param>
    private void DoSetCommunication(ICommChannelContainer? container)
    {
        // Optional delay from the "releaseCommunicationSleep" setting, which defaults to 0 (no
        // wait), applied before each SetCommunication call.
        if (_releaseCommunicationWaitTime > 0)
        {
            ((DynamicWaitEvent.WaitEventBase)new DynamicWaitEvent.Win32Event(false)).Wait(_releaseCommunicationWaitTime);
        }

        try
        {
            var text = IsBlockDevice ? DtmContainerResources.DTMStateMachine061 : DtmContainerResources.DTMStateMachine051;
            var message = DtmContainerResources.DTMStateMachine027;
            // A null container still calls SetCommunication; only the log and failure messages
            // differ.
            if (container == null)
            {
                text = IsBlockDevice ? DtmContainerResources.DTMStateMachine060 : DtmContainerResources.DTMStateMachine050;
                message = DtmContainerResources.DTMStateMachine026;
            }

            SetCommunication(text, message, container);
        }
        catch (Exception ex)
        {
            // On failure, a container passed in is disposed here because the DTM did not accept
            // it. Ownership passes to this class only on success.
            _inCreateInstance = false;
            if (container != null)
            {
                _containerInUse = null;
                ((IDisposable)container).Dispose();
            }

            throw new DTMOnlineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine006, ex);
        }
        finally
        {
            _inCreateInstance = false;
        }
    }

    private void SetCommunication(string beforeCallMessage, string communicationFailedMessage,
                                  ICommChannelContainer? container)
    {
        LogEvent(LogEventTypeEnum.Message, beforeCallMessage);

        // The flag is set only around the SetCommunication call. OnOnlineStateChanged callbacks
        // that arrive during it take the path in ResumeCommunicationSynchronized for a call still
        // in progress.
        _inCreateInstance = true;

        var fdtCommunication =
            IocContainer.Resolve<IDtmInteropManagerFdt1>().GetFdt1Channel(container, SystemTag);
        var flag = Fdt12XDtmObject.SetCommunication(fdtCommunication);

        _inCreateInstance = false;

        if (!flag)
        {
            throw new DTMOnlineRequestException(this, DtmId, communicationFailedMessage);
        }

        // The container is kept only after a successful call. GoOffline disposes it later.
        _containerInUse = container;
    }

    /// <summary>
    /// Resumes the communication.
    /// </summary>
    private void ResumeCommunicationSynchronized()
    {
        // Resuming is accepted in two cases: while SetCommunication is in progress (the DTM may
        // report online before it returns), or when the DTM is already online without the host
        // set. Otherwise the notification is ignored.
        if (!_inCreateInstance && DtmState != DTMStateMachineEnum.OnlinePerHostNotSet)
        {
            return;
        }

        // An online notification during SetCommunication can arrive before GoOnline has moved the
        // state forward. The OnlinePerHostNotSet step is raised first so observers see the states
        // in order.
        if (_inCreateInstance && (int)DtmState < (int)DTMStateMachineEnum.OnlinePerHostNotSet)
        {
            SetState(DTMStateMachineEnum.OnlinePerHostNotSet);

            RaiseDtmStateChanged(DTMStateEnum.OnlinePerHostNotSet);
        }

        SetState(DTMStateMachineEnum.OnlinePerHostSet);

        // While busy, no state is reported because SetDtmBusyState reports Busy. The real state is
        // raised when the busy counter drops back to zero.
        if (!IsBusyCore)
        {
            RaiseDtmStateChanged(DTMStateEnum.OnlinePerHostSet);
        }
    }

    /// <summary>
    /// Suspends the communication.
    /// </summary>
    private void SuspendCommunicationSynchronized()
    {
        if (DtmState != DTMStateMachineEnum.OnlinePerHostSet)
        {
            return;
        }

        SetState(DTMStateMachineEnum.OnlinePerHostNotSet);

        if (!IsBusyCore)
        {
            RaiseDtmStateChanged(DTMStateEnum.OnlinePerHostNotSet);
        }
    }

    /// <summary>
    /// Goes the offline.
    /// </summary>
    /// <param name="force">if set to true the dtm releases the communication immediately.</param>
    private void GoOffline(bool force)
    {
        // Any state ordered below OnlinePerHostNotSet counts as offline, so nothing is released
        // for it. This relies on the numeric order of DTMStateMachineEnum.
        if ((int)DtmState < (int)DTMStateMachineEnum.OnlinePerHostNotSet)
        {
            return;
        }
        try
        {
            _prepareToReleaseEvent = CreateWaitEvent();
            var text = IsBlockDevice ? DtmContainerResources.DTMStateMachine062 : DtmContainerResources.DTMStateMachine052;
            LogEvent(
                LogEventTypeEnum.Message, text);
            if (!Fdt12XDtmObject.PrepareToReleaseCommunication())
            {
                throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine029);
            }

            // Waits for the DTM to call OnPreparedToReleaseCommunication, which sets this event;
            // OnProgress resets its timeout, so a DTM that keeps reporting progress can exceed
            // _startStopWaitTime in total. With the default of 10000, a DTM that never answers
            // fails here after about 10 seconds.
            if (!_prepareToReleaseEvent.Wait(_startStopWaitTime))
            {
                throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine030);
            }

            // A fixed 100 ms pause on a fresh event after the DTM has signalled, before the field
            // is cleared and ReleaseCommunication is called.
            CreateWaitEvent().Wait(100);

            // Clearing the field makes a later OnPreparedToReleaseCommunication log a message
            // instead of setting an event that nobody waits on.
            _prepareToReleaseEvent = null;

            SetState(DTMStateMachineEnum.OnlinePerHostNotSet);
        }
        catch (Exception ex)
        {
            // The event is dropped on every failure path, so OnProgress and
            // OnPreparedToReleaseCommunication stop referring to it.
            _prepareToReleaseEvent = null;

            // Without force, a failed prepare step aborts the whole offline sequence. With force,
            // it is logged and ReleaseCommunication is still attempted.
            if (!force)
            {
                throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine009, ex);
            }

            LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine032, ex);
        }
        try
        {
            var text = IsBlockDevice ? DtmContainerResources.DTMStateMachine063 : DtmContainerResources.DTMStateMachine053;
            LogEvent(LogEventTypeEnum.Message, text);
            if (!Fdt12XDtmObject.ReleaseCommunication())
            {
                throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine031);
            }

            if (_containerInUse != null)
            {
                ((IDisposable)_containerInUse).Dispose();
                _containerInUse = null;
            }
        }
        catch (Exception ex2)
        {
            _prepareToReleaseEvent = null;

            if (!force)
            {
                throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine009, ex2);
            }

            // When forced, the channel container is disposed even though ReleaseCommunication
            // failed, so it is never kept after going offline.
            if (_containerInUse != null)
            {
                ((IDisposable)_containerInUse).Dispose();
                _containerInUse = null;
            }

            LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMStateMachine032, ex2);
        }
        // Reached only when both steps succeeded or force was set. The DTM then always ends in the
        // configured state, whatever the DTM reported.
        SetState(DTMStateMachineEnum.PrivateDialogSetEnabled);
        RaiseDtmStateChanged(DTMStateEnum.Configured);
    }
}
