/*
 * Wraps one FDT 2.0 DTM and the UI windows it opens. It starts the DTM through the inherited state
 * machine, forwards function, report, process-data, transfer, scan and channel calls to the DTM's
 * interfaces, and releases it again. OnStateChanged maps each state-machine state to a container
 * state and sets or resets four manual-reset events. The private Wait helpers block on those
 * events, pumping window messages when the caller owns the UI thread, so StartDtm, WaitForStarted,
 * ReleaseInternal and GoOffline can follow asynchronous state changes. Open UI containers are
 * tracked in a list under _invokeGuiCloseLock, and the channel caches live under
 * _commChannelsLock. Child change notifications are queued on the shared dispatcher and come back
 * through OnChildDtmEvent.
 */
#region Usings

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Threading;
using Fdt;
using Fdt.Communication;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.Reporting;
using Fdt.Frame;
using Fdt.Frame.Storage;
using IFrame = Fdt.Frame.IFrame;
using ConnectMode = Fdt.Dtm.ConnectMode;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Const;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt2;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt2.Frame;
using MelmeNix.DtmRuntime.Fdt2.Project.Actions;
using MelmeNix.DtmRuntime.Fdt2.Project.Ui;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using DtmState = MelmeNix.Runtime.DTMStateEnum;
using FdtLockDatasetException = Fdt.Frame.Storage.FdtLockDatasetException;

#endregion Usings

namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    /// <summary>
    /// Container which encapsulates an FDT 2.0 DTM and its GUI.
    /// This class implements DTM state machine for FDT 2.0, IDtmContainer and IDtmLifeTime.
    /// </summary>
    internal partial class DtmContainerFdt2 :
        DtmStateMachineFdt2,
        IBaseAspects,
        IDisposable,
        ILoggingAspectProvider,
        IDtmContainer,
        IDtmContainerFdt2,
        IDtmLifeTime,
        IDtmActiveProtocolsService,
        IDtmProgressOperationWatcher
    {
        #region Fields

        /// <summary>
        /// Read from settings with 10*1000 as the fallback. Here it bounds the wait in
        /// WaitUntilClearChildNotificationLock on _isReadyForDownloadEvent, not a GUI open.
        /// </summary>
        private readonly int _guiOpenTimeout;
        /// <summary>
        /// Guards _dtmUiContainers and the NotExisting check in StartDtm, so a container is not
        /// added, removed or started twice by racing threads.
        /// </summary>
        private readonly object _invokeGuiCloseLock;
        /// <summary>
        /// Set by OnStateChanged from Running onward and reset in the Initial, Created, Initialized
        /// and FinishingImport states. WaitDtmStarted(false) blocks on it.
        /// </summary>
        private readonly ManualResetEvent _isConfiguringStateEvent = new ManualResetEvent(false);
        /// <summary>
        /// Within OnStateChanged this is reset only for Disposing. WaitDtmReleased therefore
        /// returns at once in every other handled state and blocks while the DTM is being disposed.
        /// </summary>
        private readonly ManualResetEvent _isReadyForUploadEvent = new ManualResetEvent(false);
        /// <summary>
        /// Within OnStateChanged this is reset only for Detected.
        /// WaitUntilClearChildNotificationLock waits on it with a timeout, so going offline or
        /// releasing stalls while the DTM is in that state.
        /// </summary>
        private readonly ManualResetEvent _isReadyForDownloadEvent = new ManualResetEvent(false);
        /// <summary>
        /// Set in FinishingImport, Running, NotPowered and Detected, and reset otherwise.
        /// WaitDtmStarted(true) blocks on it when the caller wants communication allowed.
        /// </summary>
        private readonly ManualResetEvent _isCommAllowedEvent = new ManualResetEvent(false);
        /// <summary>
        /// Held by StartDtm around the first transition and by Start for the rest. When Start runs
        /// on a pool thread, it cannot begin until StartDtm has left its block.
        /// </summary>
        private readonly object _closeGuiCompletedLock;
        private readonly IChildDtmEventDispatcher _childDtmEventDispatcher;
        private readonly IDtmRuntimeTopology _dtmTopology;
        private readonly List<IDtmUiContainerFdt2> _dtmUiContainers;
        /// <summary>
        /// Lazy cache built by CommChannelInfos. OnChannelsChanged sets it to null so that the next
        /// read rebuilds it from the DTM.
        /// </summary>
        private IReadOnlyCollection<CommChannelInfo> _commChannelInfos;
        /// <summary>
        /// Lazy cache of the DTM's channels keyed by channel id, filled by GetCommunicationChannel.
        /// OnChannelsChanged clears it together with _commChannelInfos.
        /// </summary>
        private Dictionary<string, ICommunicationChannel> _commChannels;
        private readonly object _commChannelsLock;
        /// <summary>
        /// Container-level state derived from the FDT 2.0 state in OnStateChanged. The Wait helpers
        /// return it, and GetSupportedTransfer offers transfers only when it is Online.
        /// </summary>
        private DtmContainerState _containerState;
        /// <summary>
        /// One-shot restore input handed to StateFromInitializedToRunning by Start and then
        /// dropped, so a later start does not apply it again.
        /// </summary>
        private Dictionary<TopologyNode, TopologyNode> _childIdMapping;
        /// <summary>
        /// True when the DTM was not loaded from the database or has no instance data. Start passes
        /// it to the running transition and then clears it.
        /// </summary>
        private bool _hasRestored;
        /// <summary>
        /// Starts as the cloned flag from the start arguments and is cleared by Start after its
        /// single use.
        /// </summary>
        private bool _restoreHasIoData;
        private FrameCallback _frameCallback;
        /// <summary>
        /// Backing field of ShowIdentificationArea, which the constructor sets to true.
        /// </summary>
        private bool _showSystemGui;
        /// <summary>
        /// Set by UploadParameters before the asynchronous read begins and cleared in its
        /// completion callback or on a failed start. Together with _doDownload it allows one
        /// transfer at a time.
        /// </summary>
        private bool _doUpload;
        /// <summary>
        /// Non-null while a read from the device is pending. CancelOperation passes it to
        /// CancelReadDataFromDevice, and the completion callback clears it.
        /// </summary>
        private IAsyncResult _uploadAsyncResult;
        /// <summary>
        /// Set by CancelOperation so that the completion callback does not raise
        /// OnDtmUploadFinished for a cancelled upload. The callback resets it.
        /// </summary>
        private bool _uploadCanceled;

        /// <summary>
        /// Download counterpart of _doUpload, set before BeginWriteDataToDevice and cleared when
        /// the write completes or fails to start.
        /// </summary>
        private bool _doDownload;
        /// <summary>
        /// Non-null while a write to the device is pending. CancelOperation uses it to cancel that
        /// write.
        /// </summary>
        private IAsyncResult _downloadAsyncResult;
        /// <summary>
        /// Set by CancelOperation to suppress OnDtmDownloadFinished for the cancelled download.
        /// </summary>
        private bool _downloadCanceled;

        /// <summary>
        /// Non-null from BeginHardwareScan until ScanHardwareFinished clears it.
        /// IsScanningForHardware and CancelScanHardware read it.
        /// </summary>
        private IAsyncResult _scanResult;
        /// <summary>
        /// Reset when an upload starts and set when it completes or fails to start. Dispose sets it
        /// to null, and the completion callback checks for null before setting it.
        /// </summary>
        private DynamicWaitEvent _uploadCancelWaitHandle;
        /// <summary>
        /// Download counterpart of _uploadCancelWaitHandle, with the same reset-on-start and
        /// set-on-end rule.
        /// </summary>
        private DynamicWaitEvent _downloadCancelWaitHandle;

        #endregion Fields

        #region Constructors and Destructors

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmContainerFdt2"/> class.
        /// </summary>
        /// <param name="baseAspects">
        /// The <see cref="IBaseAspects"/> object.
        /// This object provides the trace-function as<see cref="IBaseAspects.Log"/> 
        /// object and it provides the module independent ressource resolver as 
        /// <see cref="IBaseAspects.IocContainer"/> object.
        /// </param>
        public DtmContainerFdt2(IBaseAspects baseAspects, IDtmLifeTimeCallback lifeTimeCallback, StartDtmContainerArgs startDtmContainerArgs) : base(baseAspects, lifeTimeCallback, startDtmContainerArgs.DtmData)
        {
            // The setting is in milliseconds, so the fallback gives a 10 s limit for
            // WaitUntilClearChildNotificationLock.
            _guiOpenTimeout = Settings.GetSetting(SettingsConstFdt2.DtmUiOpenTimeout, 10*1000);
            IDtmContainerEnvironmentFdt2 environment = IocContainer.Resolve<IDtmContainerEnvironmentFdt2>();
            ShowIdentificationArea = true;
            _dtmUiContainers = new List<IDtmUiContainerFdt2>();
            // Example: a new DTM not loaded from the database gives true. A DTM loaded from the
            // database whose PersistentData holds at least one InstanceData entry gives false, and
            // Start then passes false to the running transition.
            _hasRestored = !startDtmContainerArgs.IsLoadedFromDatabase || HasNoIoData(startDtmContainerArgs.DtmData);
            _restoreHasIoData = startDtmContainerArgs.IsCloned;
            // Converts the start arguments' child id mapping into topology-node pairs for the one
            // restore pass in Start.
            _childIdMapping = InternalFactoryFdt2.Map(startDtmContainerArgs.ChildIdMapping);
            // The container begins as NotExisting. Only from this state does StartDtm run the
            // start sequence.
            _containerState = DtmContainerState.NotExisting;
            _invokeGuiCloseLock = new object();
            _closeGuiCompletedLock = new object();
            _commChannelsLock = new object();
            _childDtmEventDispatcher = environment.ChildDtmEventDispatcher;
            _dtmTopology = environment.FrameProject.RuntimeTopology;
            Environment = environment.Environment;
            // The container works on a copy of the inherited IocContainer before registering
            // itself as IBaseAspects and IDtmContainer. Dispose disposes this copy.
            IocContainer = IocContainer.CreateCopy();
            IocContainer.RegisterInstance<IBaseAspects>(this);
            IocContainer.RegisterInstance<IDtmContainer>(this);
            // Both cancel wait handles are created here and stay alive until Dispose nulls them.
            _uploadCancelWaitHandle = new DynamicWaitEvent(true);
            _downloadCancelWaitHandle = new DynamicWaitEvent(true);
        }

        #endregion Constructors and Destructors

        #region Properties

        /// <summary>
        /// Gets a value indicating whether a FDT 2.0 DTM is running.
        /// </summary>
        public bool IsRunning
        {
            // Any DTMStateEnum value other than its default counts as running.
            get { return DTMState != default(DtmState); }
        }

        /// <summary>
        /// Gets the functions which are provided by the DTM.
        /// </summary>
        public FunctionInfo FunctionInfo
        {
            // Passes true, so a cached FunctionInfo, loaded before or pushed by
            // OnFunctionsChanged, is returned without asking the DTM again.
            get { return GetFunctionInfo(true); }
        }

        /// <summary>
        /// Gets the report information which indicates the available reports.
        /// </summary>
        /// <returns>The information about the available reports is returned.</returns>
        public ReportInfo AvailableReports
        {
            // Throws DTMFunctionNotSupportedException when the DTM has no IReporting. Otherwise it
            // returns the cached report list, which can be null if reading it failed.
            get { return GetAvailableReports(); }
        }

        /// <summary>
        /// Gets all communication channels information.
        /// </summary>
        public IReadOnlyCollection<CommChannelInfo> CommChannelInfos
        {
            get
            {
                lock (_commChannelsLock)
                {
                    // Built on first read under the lock. OnChannelsChanged sets the cache to null
                    // so that the next read asks the DTM again.
                    if (_commChannelInfos == null)
                    {
                        _commChannelInfos = GetAllChannelInfos();
                    }
                    return _commChannelInfos;
                }
            }
        }

        /// <summary>
        /// Gets all comm channel proxies.
        /// </summary>
        public ICommChannelProxyList CommChannelProxies
        {
            // Each read builds a new collection with a new proxy per channel, taken from the
            // cached CommChannelInfos.
            get { return GetAllCommChannelProxies(); }
        }

        /// <summary>
        /// Gets a value indicating whether the DTM has open GUI instances.
        /// </summary>
        public bool HasOpenGui
        {
            // Counts containers that were created but not yet removed. CanBeDisposed and
            // DisposeRequest use it to hold back disposal and release.
            get { return _dtmUiContainers.Count > 0; }
        }

        /// <summary>
        /// Gets the tags which are set by the container. If the tag is empty the container sets the tag
        /// to "Device identification string". the Tag can be changed by setting it.
        /// </summary>
        public string DtmTag
        {
            get { return DtmData.XmlParameterTag; }
            // Setting the tag also pushes the system GUI label to the DTM and raises data-changed
            // events through SetDtmTag.
            set { SetDtmTag(value, true); }
        }

        /// <summary>
        /// Gets or sets the value for which the device identification area is shown in the GUI.
        /// </summary>
        public bool ShowIdentificationArea
        {
            get { return _showSystemGui; }
            set { _showSystemGui = value; }
        }

        /// <summary>
        /// Gets the transfers which are supported by the device.
        /// </summary>
        public SupportedTransfer SupportedOnlineTransfer
        {
            get { return GetSupportedTransfer(); }
        }

        /// <summary>
        /// Gets the interface for the frame callback functions.
        /// </summary>
        public IFrame FrameCallback
        {
            // Created on first use and reused afterwards. Start hands it to the DTM during the
            // Created to Initialized transition.
            get { return _frameCallback ?? (_frameCallback = new FrameCallback(this)); }
        }

        /// <summary>
        /// Gets a value indicating whether at least one parent DTM was started.
        /// </summary>
        public bool HasActiveParent
        {
            get
            {
                var dtmNode = GetDtmNode();
                // False when the DTM is not in the topology or none of its parents is active
                // according to the lifetime callback.
                return dtmNode != null && dtmNode.ParentNodes.Any((node) => _lifeTimeCallback.IsDtmActive(node.SystemTag));
            }
        }

        /// <summary>
        /// Gets a value indicating whether at least one child DTM was started.
        /// </summary>
        public bool HasActiveChild
        {
            get
            {
                ITopologyNode node = GetDtmNode();
                // Same rule as HasActiveParent, applied to the node's children.
                return node != null && node.ChildNodes.Any((child) => _lifeTimeCallback.IsDtmActive(child.SystemTag));
            }
        }

        /// <summary>
        /// Gets a value indicating whether the DTM supports hardware scan.
        /// </summary>
        public bool SupportsHardwareScan
        {
            // Hardware scan is offered only when the DTM exposes an IHardwareInformation
            // implementation.
            get { return Dtm.HardwareInformation != null; }
        }

        /// <summary>
        /// Gets Indicates if hardware scan is in progress.
        /// </summary>
        public bool IsScanningForHardware
        {
            get { return _scanResult != null; }
        }

        /// <summary>
        /// Gets a value indicating whether the container can be disposed or not.
        /// </summary>
        protected override bool CanBeDisposed
        {
            get
            {
                // Disposal is refused while a transaction is open, a GUI is open, a child
                // notification job runs for this DTM, or the DTM is in Initial, NotPowered or
                // Detected.
                if (DtmData.HasActiveTransaction)
                {
                    return false;
                }
                if (HasOpenGui)
                {
                    return false;
                }
                if (_childDtmEventDispatcher.HasRunningCallbackJob(SystemTag))
                {
                    return false;
                }

                if (this.Fdt2DtmState == Fdt2DtmState.Initial || this.Fdt2DtmState == Fdt2DtmState.NotPowered ||
                    this.Fdt2DtmState == Fdt2DtmState.Detected)
                {
                    return false;
                }
                return true;
            }
        }

        #endregion Properties

        #region Other Methods

        private ITopologyNode GetDtmNode()
        {
            // Can return null when the DTM is not in the runtime topology. HasActiveParent and
            // HasActiveChild treat that as no active relative.
            return _dtmTopology.FindNodeWithPreliminary(DtmId);
        }

        #endregion Other Methods

        #region IDisposable Members

        /// <summary>
        /// Releases all resources which are used by the container.
        /// </summary>
        public void Dispose()
        {
            // Disposes the cancel handles first and nulls them. Late upload or download completion
            // callbacks test for null before setting them.
            _downloadCancelWaitHandle.Dispose();
            _downloadCancelWaitHandle = null;
            _uploadCancelWaitHandle.Dispose();
            _uploadCancelWaitHandle = null;

            if (_isReadyForDownloadEvent != null) _isReadyForDownloadEvent.Close();
            if (_isReadyForUploadEvent != null) _isReadyForUploadEvent.Close();
            if (_isCommAllowedEvent != null) _isCommAllowedEvent.Close();
            if (_isConfiguringStateEvent != null) _isConfiguringStateEvent.Close();
            // Disposes the IocContainer copy made in the constructor, not the one that was passed
            // in.
            IocContainer.Dispose();
        }

        #endregion IDisposable Members

        #region IDtmContainer Members

        /// <summary>
        /// Starts the execution of functions provided by the DTM.
        /// </summary>
        /// <param name="command">Information about the command function which is provided by the DTM.</param>
        /// <param name="arguments">Arguments which are needed by the function.</param>
        /// <exception cref="Runtime.Exceptions.DTMException">If executing function fails by any reason.</exception>
        public void ExecuteCommandFunction(CommandFunction command, FdtList<FunctionArgument> arguments)
        {
            // Logs the label, requires the DTM's ICommandFunction, and hands off to the private
            // overload. That overload sets the busy state and starts the function asynchronously,
            // so this returns before the function finishes.
            string message = string.Format(CultureInfo.InvariantCulture,
                DtmRuntimeFdt2Resources.ExecutingICommandFunction, ((FunctionItem)command).Label);
            LogEvent(LogEventTypeEnum.Info, message);
            var commandFunction = Dtm.CommandFunction;
            // A DTM without ICommandFunction cannot run any command function, so the call fails
            // before anything is started.
            if (commandFunction == null)
            {
                const string INFO_MESSAGE = "DTM does not support a CommandFunction";
                LogEvent(LogEventTypeEnum.Exception, INFO_MESSAGE);
                throw new DTMException(this, DtmId, INFO_MESSAGE);
            }
            ExecuteCommandFunction(commandFunction, ((ExecutableFunction)command).FunctionId, arguments);
        }

        /// <summary>
        /// Executes an UiCommandFunction.
        /// </summary>
        /// <param name="uiFunction">UiCommandFunction</param>
        /// <param name="arguments">Arguments which are needed by the function.</param>
        /// <exception cref="Runtime.Exceptions.DTMException">If executing function fails by any reason.</exception>
        public void ExecuteUiCommandFunction(UiFunction uiFunction, FdtList<FunctionArgument> arguments)
        {
            DtmUiManifest manifest;
            // Finds the manifest that declares this function id. It throws
            // DTMFunctionNotSupportedException when none does.
            var uiFunctionInfo = GetUiFunctionInfoFromFdt2TypeInfo(uiFunction, out manifest);
            if (!(uiFunctionInfo is UiCommandFunctionInfo))
            {
                throw new ArgumentException("UI function info does not represent a UiCommandFunction",
                    "uiFunction");
            }
            // Creating the container also registers it in _dtmUiContainers and raises the
            // UI-opening event, so from here it counts as an open GUI.
            DtmUiContainerFdt2Command uiCommandFunction =
                (DtmUiContainerFdt2Command) CreateUiContainerFdt2(manifest, uiFunctionInfo, uiFunction);
            ICommandFunction commandFunction;
            try
            {
                // The command function is available only after the UI container has been
                // initialised.
                uiCommandFunction.Initialize();
                commandFunction = uiCommandFunction.CommandFunction;
                if (commandFunction == null)
                {
                    throw new DTMException(this, DtmId,
                        "IDtmUiCommandFunction does not present a CommandFunction belonging to the DTM");
                }
            }
            catch (Exception)
            {
                // On any failure the container is taken out of the list and disposed, so it does
                // not keep HasOpenGui true and block release.
                RemoveUiContainer(uiCommandFunction);
                uiCommandFunction.Dispose();
                throw;
            }
            string message = string.Format(CultureInfo.InvariantCulture,
                DtmRuntimeFdt2Resources.ExecutingICommandFunction, ((FunctionItem)uiFunction).Label);
            LogEvent(LogEventTypeEnum.Info, message);
            // From here the flow is the same as for a plain command function: busy state set, then
            // an asynchronous job.
            ExecuteCommandFunction(commandFunction, ((ExecutableFunction)uiFunction).FunctionId, arguments);
        }

        /// <summary>
        /// Executes a document function.
        /// </summary>
        /// <param name="documentFunction">The document function.</param>
        public void ExecuteDocumentFunction(DocumentFunction documentFunction)
        {
            if (documentFunction == null)
            {
                throw new ArgumentNullException("documentFunction");
            }
            // The "<no document>" text is only used in the log line. It never reaches
            // Process.Start.
            string document = (documentFunction.Document != null && documentFunction.Document.PathOrUrl != null)
                                  ? documentFunction.Document.PathOrUrl.ToString()
                                  : "<no document>";
            string messageString = string.Format(CultureInfo.InvariantCulture,
                DtmRuntimeFdt2Resources.Fdt2DtmContainerExecuteDocumentFunctionOpenDocument, document);
            LogEvent(LogEventTypeEnum.Info, messageString);
            if (documentFunction.Document != null && documentFunction.Document.PathOrUrl != null)
            {
                // UseShellExecute makes the operating system open the path or URL with its
                // associated program. With no document, nothing is started.
                Process process = new Process
                {
                    StartInfo = {UseShellExecute = true, FileName = documentFunction.Document.PathOrUrl.ToString()}
                };
                process.Start();
            }
        }

        /// <summary>
        /// Gets the DTM generated report and stores it to the path specified.
        /// Initially this is a synchronous call, so the execution will block until the 
        /// report file has been generated.
        /// </summary>
        /// <param name="reportId">The report id of the desired report.</param>
        /// <param name="storageDirectory">The directory where the report should be stored.</param>
        /// <exception cref="InvalidOperationException"/>
        /// <exception cref="ArgumentNullException"/>
        /// <returns>Returns the path and the file name where the report was stored.</returns>
        public string GetReport(int reportId, Uri storageDirectory)
        {
            if (storageDirectory == null)
            {
                throw new ArgumentNullException("storageDirectory",
                    DtmRuntimeFdt2Resources.ArgumentNullExceptionStorageDirectoryIsNull);
            }

            // The report must appear in the cached list loaded through AvailableReports. If that
            // property was never read, or the id is not found, the call fails even if the DTM
            // could produce the report.
            if (_availableReports == null || FindExecutableReport(_availableReports.AvailableReports, reportId) == null)
            {
                throw new InvalidOperationException(DtmRuntimeFdt2Resources.InvalidOperationExceptionSpecifiedReportDoesNotExist);
            }

            try
            {
                string cTrace = string.Format(CultureInfo.InvariantCulture,
                    DtmRuntimeFdt2Resources.CallIReportingGenerateReport, reportId);
                LogEvent(LogEventTypeEnum.Info, cTrace);
                // Starts progress tracking. ReportingGenerateReportFinished stops it on
                // completion, and the catch below stops it on failure.
                OnDtmProgressOperationStarted();
                IReporting reporting = this.Dtm.Reporting;
                // Calling End right after Begin blocks this thread until the report file exists.
                // Progress goes out as non-cancelable events.
                return reporting.EndGenerateReport(
                    reporting.BeginGenerateReport(reportId, storageDirectory, (info, data) => RaiseDtmProgressEvent(info.PercentComplete, info.Message, false), ReportingGenerateReportFinished, null));
            }
            catch (Exception ex)
            {
                OnDtmProgressOperationStopped();
                // Every failure, including one from End, is wrapped as the causal exception with a
                // generic report-failed message.
                throw RuntimeFrameException.GetCausalException(this,
                    DtmRuntimeFdt2Resources.RuntimeFrameExceptionGeneratingReportFailed, ex);
            }
        }
        #endregion IDtmContainer Members

        #region IDtmContainerFdt2 Members

        /// <summary>
        /// Starts the DTM implementation and its GUI.
        /// </summary>
        /// <exception cref="Runtime.Exceptions.DTMException">If starting DTM failed by any reason.</exception>
        public void StartDtm()
        {
            bool doStart = false;
            // Only the call that finds NotExisting moves the container to ContainerCreated and
            // performs the start. Later calls while ContainerCreated only check the installation
            // again, and calls in other states do nothing.
            lock(_invokeGuiCloseLock) {
                if (_containerState == DtmContainerState.NotExisting)
                {
                    _containerState = DtmContainerState.ContainerCreated;
                    doStart = true;
                    // load reference type 
                    TryLoadReferenceTypeInfo();
                    // Validate if installation is not corrupt
                    ValidateDtmIsInstalled();
                }
                else
                {
                    if (_containerState == DtmContainerState.ContainerCreated)
                    {
                        // Validate if installation is not corrupt
                        ValidateDtmIsInstalled();
                    }
                }
            }
            // All calls except the one that claimed the start return here.
            if (!doStart) return;

            lock (_closeGuiCompletedLock)
            {
                LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.Fdt2DtmContainerStartDtmStartingDtm);
                // The Initial to Created transition runs on the calling thread, inside the lock.
                StateFromInitialToCreated();
                Action worker = Start;
                bool hasAccess = false;
                // When no synchronisation context is registered, hasAccess stays false and Start
                // runs synchronously.
                var sync = IocContainer.Resolve<ISynchronizationContext>();
                if (sync != null) hasAccess = sync.HasAccess;
                // in WPF-Environments we need to avoid synchronous calls to the UI thread
                if (hasAccess)
                {
                    // A caller that owns the UI thread is not blocked by the start. Exceptions on
                    // the pool thread are only logged, so such callers learn the result through
                    // WaitForStarted.
                    ThreadPool.QueueUserWorkItem(state =>
                    {
                        try
                        {
                            worker();
                        }
                        catch (Exception e)
                        {
                            var innerMsg = string.Format("Exception while executing callback process: {0}", e.Message);
                            LogEvent(LogEventTypeEnum.Exception, innerMsg, e);
                        }
                    });
                }
                else
                {
                    // Without UI access, Start runs inline, and its exceptions reach the caller of
                    // StartDtm.
                    worker();
                }
            }
        }

        /// <summary>
        /// Waits until the DTM reaches the state "Started".
        /// </summary>
        /// <param name="communicationAllowed">True if DTM is forced into state communication allowed, false if not.</param>
        /// <returns>True if execution was successful, otherwise false.</returns>
        public bool WaitForStarted(bool communicationAllowed = false)
        {
            // The wait has no timeout. With communicationAllowed it waits for _isCommAllowedEvent,
            // otherwise for _isConfiguringStateEvent.
            WaitDtmStarted(communicationAllowed);
            Fdt2DtmState state = communicationAllowed ? Fdt2DtmState.CommunicationAllowed : Fdt2DtmState.Running;
            Fdt2DtmState currentState = this.Fdt2DtmState;
            // Relies on the declaration order of Fdt2DtmState. Example: waiting for Running while
            // the state is Running gives true. A state at or beyond Disposing gives false even
            // though the wait ended.
            return currentState >= state &&
                currentState < Fdt2DtmState.Disposing;
        }

        /// <summary>
        /// Waits until the DTM reaches the state "Released".
        /// </summary>
        /// <returns>True if execution was successful, otherwise false.</returns>
        public bool WaitForReleased()
        {
            // The upload-ready event is reset only while Disposing. The result is true only when
            // the container then ended Closed, which Disposed and Zombie produce.
            return WaitDtmReleased() == DtmContainerState.Closed;
        }

        /// <summary>
        /// Sets a FDT 2.0 active bus address instance.
        /// This is important if there are more than one bus address instances
        /// but only one can used by the FDT 2.0 DTM.
        /// </summary>
        /// <param name="xpath">XPath to the bus address.</param>
        /// <param name="instanceName">The bus address instance.</param>
        public void SetActiveBusAddressInstance(string xpath, string instanceName)
        {
        }

        /// <summary>
        /// Closes all Guis, which are opened by the DTM container.
        /// </summary>
        /// <param name="wait">
        /// True indicates that function waits until all GUIs are closed.
        /// If false the functions starts all close processes and returns if the processes were started. 
        /// If false the ClosingFinishedHandler must be used to get the information when the close process is finished.
        /// </param>
        /// <param name="force">True if the DTM shall be closed even if the close is refused by runtime frame.</param>
        /// <exception cref="InvalidOperationException"/>
        /// <exception cref="DTMException"/>
        public void CloseAllGuis(bool wait, bool force)
        {
            // Snapshot taken under the lock, so close jobs that remove containers through
            // OnUiContainerClosed do not disturb the loop.
            List<DtmUiContainerAsyncCloseJobFdt2> closeJobs = new List<DtmUiContainerAsyncCloseJobFdt2>();
            bool errorDetected = false;
            bool invalidStateDetected = false;
            List<IDtmUiContainerFdt2> uiContainers;
            lock (_invokeGuiCloseLock)
            {
                uiContainers = new List<IDtmUiContainerFdt2>(_dtmUiContainers);
            }

            // first close all GUIs
            foreach (var container in uiContainers)
            {
                // Failures to start a close job are recorded and the loop goes on, so every GUI
                // gets a close attempt.
                try
                {
                    var closeJob = new DtmUiContainerAsyncCloseJobFdt2(container);
                    closeJob.Start(force);
                    closeJobs.Add(closeJob);
                }
                catch (FdtInvalidStateException)
                {
                    invalidStateDetected = true;
                }
                catch (Exception)
                {
                    errorDetected = true;
                }
            }

            // Without waiting, start errors and invalid states are dropped, and completion has to
            // be observed elsewhere.
            if (!wait) return;

            // and now wait for finish of all close jobs
            bool refuseToCloseDetected = false;
            foreach (var closeJob in closeJobs)
            {
                // Waits for the jobs one after another. Only a refusal by the frame is noted here.
                if (closeJob.WaitForFinish().Result == CloseJobResultFdt2.CloseResult.FrameRefusedToClose)
                {
                    refuseToCloseDetected = true;
                }
            }

            // With force the method never throws. Example: three GUIs where the frame refuses one,
            // without force, give a DTMException after all three jobs have finished.
            if (!force && (refuseToCloseDetected || invalidStateDetected || errorDetected))
            {
                throw new DTMException(this, DtmId, DtmRuntimeFdt2Resources.DtmExceptionAtLeastOneUiCouldNotBeClosed);
            }
            return;
        }

        /// <summary>
        /// Handles GeneralChildDataChanged: the child's system tag is passed to the DTM as the
        /// token.
        /// </summary>
        private void ChildDataChangedFinishedCallback(Guid token)
        {
            try
            {
                var callback = this.Dtm.ChildDtmEvents;
                if (callback != null)
                {
                    LogEvent(LogEventTypeEnum.Info, "BEGIN IChildDTMEvents.ChildDataChanged");
                    callback.GeneralChildDataChanged(token);
                }
            }
            catch (Exception e)
            {
                // Failures are logged and not rethrown, so the dispatcher that delivered the event
                // is not interrupted.
                string message =
                    string.Format(CultureInfo.InvariantCulture,
                        DtmRuntimeFdt2Resources.AddressInfoChangedEventJobExceptionWhileForwardingNotificationToParent,
                        e);
                LogEvent(LogEventTypeEnum.Error, message, e);
            }
        }

        /// <summary>
        /// Called if an Dtm should be disposed.
        /// </summary>
        /// <param name="force">If true the dispose is starteed even if the state machine fired the disposeRefuse event.</param>
        public void DisposeRequest(bool force)
        {
            // Check for transaction
            if (DtmData.HasActiveTransaction)
            {
                if (!force)
                {
                    throw new RuntimeFrameException(this, "could not released (due to transaction mode)");
                }
                LogEvent(LogEventTypeEnum.Warning, "currently active transaction overridden (forced release)");
            }

            //check for running child nofitication jobs 
            if (_childDtmEventDispatcher.HasRunningCallbackJob(SystemTag))
            {
                if (!force)
                {
                    throw new RuntimeFrameException(this,
                        "could not released (due to chil notification transaction mode)");
                }
                else
                {
                    LogEvent(LogEventTypeEnum.Warning,
                        "currently active child notification process overridden (forced release)");
                }
            }

            if(IsBusy){
                if(!force){
                    throw new RuntimeFrameException(this, string.Format(CultureInfo.InvariantCulture,
                        DtmRuntimeFdt2Resources.DTMProxyInvalidState,
                        DtmContainerResources.DTMContainer061));
                }
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMContainer062);
            }

            // Check if state is ok for release
            if (DTMState >= DtmState.Configuring)
            {
                _dtmTopology.SetDtmOffline(DtmId, force);
            }

            // Close all GUIs
            CloseAllGuis(true, force);

            // Check for client references
            if (ClientReferences.HasReference)
            {
                if (!force)
                {
                    string eol = System.Environment.NewLine;
                    string message = string.Format(CultureInfo.InvariantCulture, 
                        "{0}{1}{2}", DtmContainerResources.DTMContainer059, eol,
                        string.Join(eol, ClientReferences.GetReferenceInfo()));
                    throw new DTMStillInUseException(this, DtmId, message);
                }
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMContainer060);
            }

            // Polls the dispatcher for up to DtmTimeoutReleaseGui milliseconds, 5000 by default.
            if (!WaitForChildNotificationFinished())
            {
                if (!force)
                {
                    throw new RuntimeFrameException(this, string.Format(CultureInfo.InvariantCulture,
                        DtmRuntimeFdt2Resources.DTMProxyInvalidState,
                        DtmContainerResources.DTMContainer066));
                }
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMContainer067);
            }

            // When a forced close still left a GUI open, the method returns without releasing and
            // without raising an error.
            if (!HasOpenGui)
            {
                // release container
                ReleaseInternal(force);
            }
        }

        /// <summary>
        /// Release the FDT 2.0 dtm and dispose all running GUIs and all resources which are used
        /// by the container. 
        /// </summary>
        /// <returns>True if releasing the DTM was successful, false if the container releasing was refused.</returns>
        /// <exception cref="InvalidOperationException"/>
        /// <exception cref="DTMException"/>
        public bool Release()
        {
            // Non-forced release. It returns false when the lifetime callback vetoes or the
            // container is still active.
            return ReleaseInternal(false);
        }

        #endregion IDtmContainerFdt2 Members

        #region IDtmData Members

        /// <summary>
        /// Send a Dtm Log Event along with out args
        /// </summary>
        /// <param name="eventType">The vent Type</param>
        /// <param name="message">The message</param>
        /// <param name="data">Out Args for Event</param>
        public void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] data)
        {
            // Attaches the module name, DTM id and current tag to the entry before logging it.
            LogEvent logEvent = new LogEvent
            {
                Type = eventType, 
                Source = InternalModuleInfo.ModuleName,
                DtmId = DtmId,
                DtmSystemGuiLabel = DtmData.XmlParameterTag, 
                Message = message, 
                Data = data
            };
            LogEvent(logEvent);
        }

        #endregion //IDtmData Members

        #region IDtmProxy Members

        /// <summary>
        /// Gets the Processdata information of the given channel.
        /// </summary>
        /// <param name="channelId">The id of the channel for which the information shall be received.</param>
        /// <returns>The Processdata information of the given channel is returned.</returns>
        public ProcessDataInfo GetProcessDataInfo(Guid channelId)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.FdtDtmIoGetProcessDataCall);
            // Returns null when the DTM has no IProcessData. Otherwise Begin and End run back to
            // back, so the call blocks until the DTM answers.
            ProcessDataInfo result = null;
            IProcessData processData = this.Dtm.ProcessData;
            if (processData != null)
            {
                result = processData.EndGetProcessData( processData.BeginGetProcessData(channelId, null, null));
            }
            return result;
        }

        /// <summary>
        /// Executes the given FDT 2.0 UiFunction in an new GUI.
        /// The function is executed asynchronously.
        /// </summary>
        /// <param name="uiFunction">The UiFunction. This object image the UiFunction which is provided by the FDT 2.0 DTM.</param>
        /// <returns>Invoke id of the UiFunction.</returns>
        /// <exception cref="InvalidOperationException"/>
        /// <exception cref="DTMFunctionNotSupportedException"/>
        public Guid ExecuteUiFunction(UiFunction uiFunction)
        {
            // A null showSystemGui with sync false selects AsyncInitializeAndExecute in the
            // private overload.
            return ExecuteUiFunction(uiFunction, null, false);
        }

        /// <summary>
        /// Executes the given FDT 2.0 UiFunction in an new GUI.
        /// The function is executed asynchronously.
        /// </summary>
        /// <param name="uiFunction">The UiFunction. This object image the UiFunction which is provided by the FDT 2.0 DTM.</param>
        /// <param name="showSystemGui">The "ShowSystemGui" flag.</param>
        /// <returns>Invoke id of the UiFunction.</returns>
        /// <exception cref="InvalidOperationException"/>
        /// <exception cref="DTMFunctionNotSupportedException"/>
        public Guid ExecuteUiFunction(UiFunction uiFunction, bool showSystemGui)
        {
            // With showSystemGui true the private overload initialises and executes on the calling
            // thread. With false it uses the asynchronous path.
            return ExecuteUiFunction(uiFunction, showSystemGui, false);
        }

        /// <summary>
        /// Executes the given FDT 2.0 UiFunction in an new GUI.
        /// The function is executed synchronously.
        /// </summary>
        /// <param name="uiFunction">The UiFunction. This object image the UiFunction which is provided by the FDT 2.0 DTM.</param>
        /// <param name="showSystemGui">The "ShowSystemGui" flag.</param>
        /// <returns>Invoke id of the UiFunction.</returns>
        /// <exception cref="InvalidOperationException"/>
        /// <exception cref="DTMFunctionNotSupportedException"/>
        /// <exception cref="TimeoutException"/>
        public Guid ExecuteUiFunctionSync(UiFunction uiFunction, bool showSystemGui)
        {
            // sync true forces Initialize and Execute on the calling thread whatever the flag is.
            return ExecuteUiFunction(uiFunction, showSystemGui, true);
        }

        /// <summary>
        /// Executes the given FDT 2.0 UiFunction in an new GUI.
        /// </summary>
        /// <param name="uiFunction">The UiFunction. This object image the UiFunction which is provided by the FDT 2.0 DTM.</param>
        /// <returns>Invoke id of the UiFunction.</returns>
        /// <exception cref="InvalidOperationException"/>
        /// <exception cref="DTMFunctionNotSupportedException"/>
        /// <exception cref="TimeoutException"/>
        public FunctionResult ExecuteModalUiFunction(UiFunction uiFunction)
        {
            DtmUiManifest manifest;
            var uiFunctionInfo = GetUiFunctionInfoFromFdt2TypeInfo(uiFunction, out manifest);
            var uiContainer = CreateUiContainerFdt2(manifest, uiFunctionInfo, uiFunction);
            FunctionResult result = null;
            var manualResetEvent = new ManualResetEvent(false);
            // The handler is attached before Initialize, so a close during Execute still stores
            // the result and sets the event.
            uiContainer.UiClosed += delegate(Guid invokeId, FunctionResult functionResult)
            {
                result = functionResult;
                manualResetEvent.Set();
            };
            try
            {
                uiContainer.Initialize();
                // this will block the client until the ui container was closed
                uiContainer.Execute(true);
            }
            catch (Exception)
            {
                // On failure the container is only taken out of the list and the exception is
                // rethrown.
                RemoveUiContainer(uiContainer);
                throw;
            }
            // When the close notification does not arrive within GetDtmCloseUiRequestTimeout, an
            // empty FunctionResult is returned instead of the captured one.
            if (!manualResetEvent.WaitOne(Settings.GetDtmCloseUiRequestTimeout()))
            {
                return new FunctionResult();
            }
            return result;
        }

        /// <summary>
        /// Tries to get the ui container with specified id.
        /// </summary>
        /// <param name="id">The id of the ui to look for.</param>
        /// <param name="uiContainer">If a ui container with specified id is found this
        /// argument represents the found ui container else null.</param>
        /// <returns>The method returns true if a ui with specified id was found else false.</returns>
        public bool TryGetUiContainer(InvokeId id, out IDtmUiContainerFdt2 uiContainer)
        {
            lock (_invokeGuiCloseLock)
            {
                // Compares the container's invoke Guid with id.Id and returns the first match.
                uiContainer = _dtmUiContainers.Find((uiCont) => uiCont.InvokeId == id.Id);
                return uiContainer != null;
            }
        }

        /// <summary>
        /// Gets a value that indicates whether a function given by its function ID is enabled or not.
        /// </summary>
        /// <param name="functionId">The function ID. </param>
        /// <returns>True if function is enabled, otherwise false.</returns>
        /// <exception cref="DTMFunctionNotSupportedException">The DTM doesn't support the FDT interface IFunctions.</exception>
        public bool IsFunctionEnabled(int functionId)
        {
            // Uses the cached FunctionInfo, which throws DTMFunctionNotSupportedException when the
            // DTM has no IFunctions.
            int functionIdToSearch = functionId;
            ExecutableFunction function =
                FunctionInfo.FunctionItems.OfType<ExecutableFunction>().FirstOrDefault(
                    (func) => func.FunctionId == functionIdToSearch);
            // An id that is not among the executable functions counts as enabled, so callers are
            // not blocked by unknown ids.
            if (function == null) return true;
            return ((FunctionItem)function).Enabled;
        }
        #endregion IDtmProxy Members

        #region IDtmContainerEvents Members

        /// <summary>
        /// To inform the container about the fact that a gui is closed.
        /// </summary>
        /// <param name="uiContainer">The ui container of the gui which was closed.</param>
        public void OnUiContainerClosed(IDtmUiContainerFdt2 uiContainer)
        {
            lock (_invokeGuiCloseLock)
            {
                // Removal and the closed event happen under the same lock that
                // CreateUiContainerFdt2 uses for adding and the opening event, so the two
                // notifications stay in order.
                _dtmUiContainers.Remove(uiContainer);
                OnDtmUiClosed(GuidConverter.GuidToString(uiContainer.InvokeId), uiContainer.IsFrameRefuseToOpen);
            }
        }

        #endregion IDtmContainerEvents Members

        #region IDtmCommGateway Members

        /// <summary>
        /// Gets the communication channel with given ID.
        /// </summary>
        /// <param name="channelId">Id of channel which is to be searched and returned.</param>
        /// <returns>Channels with specified id.</returns>
        /// <exception cref="ArgumentNullException">Specified communication channel id was null.</exception>
        /// <exception cref="InvalidOperationException">Communication state has invalid value.</exception>
        public Fdt.Communication.ICommunicationChannel GetCommunicationChannel(string channelId)
        {
            // CheckConfiguringState runs first and can throw InvalidOperationException before the
            // cache is read.
            CheckConfiguringState();
            lock (_commChannelsLock)
            {
                if (_commChannels == null)
                {
                    // Built on first use. It stays null when the DTM has no IChannels or no
                    // channel collection, and then every call returns null.
                    _commChannels = GetAllCommChannels();
                }
                if (_commChannels == null)
                {
                    return null;
                }
                ICommunicationChannel channel;
                // An unknown id leaves channel null. A null id makes Dictionary.TryGetValue throw
                // ArgumentNullException.
                _commChannels.TryGetValue(channelId, out channel);
                return channel;
            }
        }

        #endregion IDtmCommGateway Members

        #region IDtmCommControl Members

        /// <summary>
        /// Goes the DTM online: the topology connects the DTM (and its parents) through the channel of its parent node.
        /// </summary>
        /// <param name="connectMode">The connect mode which shall be set.</param>
        /// <param name="parentNodeId">The parent node id.</param>
        public void GoOnline(ConnectMode connectMode, string parentNodeId)
        {
            // Going online is delegated to the topology, which connects through the parent node
            // given by id without a device type check.
            _dtmTopology.SetDtmOnline(connectMode, DeviceTypeCheckMode.NoCheck, DtmId, parentNodeId);
        }

        /// <summary>
        /// Goes the DTM online.
        /// </summary>
        /// <param name="channelContainer">
        /// The comm channel manager which provide the communication channel dispatcher
        /// for the communication between the DTM and the device communication dll.
        /// </param>
        /// <param name="connectMode">The connect mode which shall be set.</param>
        public void GoOnline(ICommChannelContainer channelContainer, ConnectMode connectMode)
        {
            // Outside Running the channel container is disposed here and the call returns quietly.
            // In that case this method owns the container.
            if(this.Fdt2DtmState != Fdt2DtmState.Running) {
                if(channelContainer != null) channelContainer.Dispose();
                return;
            }

            if(channelContainer == null)
            {
                // A null container still moves the DTM to communication allowed, with no channel
                // proxy.
                StateRunningToCommunicationAllowed(null, connectMode);
            }
            else
            {
                // The interop manager wraps the container into an FDT 2.0 channel proxy for this
                // DTM's system tag.
                var proxy = IocContainer.Resolve<IDtmInteropManagerFdt2>().GetFdt2Channel(channelContainer,
                    SystemTag);
                StateRunningToCommunicationAllowed(proxy, connectMode);
            }
        }

        /// <summary>
        /// Goes the DTM into state Running.
        /// </summary>
        /// <param name="keepChannel">If true the existing channel of FDT DTM stays else
        /// the channel is destroyed.</param>
        /// <param name="goOfflineAll">If true the method waits until the DTM has gone offline.</param>
        /// <exception cref="DTMException"/>
        public void GoOffline(bool keepChannel, bool goOfflineAll)
        {
            // Change to state running
            StateCommunicationAllowedToRunning(keepChannel);

            if (goOfflineAll)
            {
                // Blocks up to _guiOpenTimeout until the Detected state is left, and throws
                // DTMOfflineRequestException on timeout.
                WaitUntilClearChildNotificationLock();
            }
        }

        #endregion IDtmCommControl Members

        #region IDtmChildEvents Members

        /// <summary>
        /// Notifies an child event.
        /// </summary>
        /// <param name="args">The ChildDtmEventArguments.</param>
        public void OnChildDtmEvent(ChildDtmEventArguments args)
        {
            Guid systemTag = args.ChildDtmSystemTag;
            Guid protocolId = args.ProtocolId;
            // Converts the dispatcher's string ids into IdReference items before forwarding them
            // to the DTM.
            FdtList<IdReference> references = Fdt2DatatypeHelper.ToIdReferenceList(args.ChangedItems);
            // Each type is forwarded to the matching IChildDtmEvents call. Types without a case
            // are ignored.
            switch (args.Type)
            {
                case ChildDtmEventTypes.AddressInfoChanged:
                    // Only this path passes triggerDataChanged true, so a blocked address change
                    // raises an IOData data-changed event instead.
                    SendAddresChangedEvent(systemTag, protocolId, references, true);
                    break;
                case ChildDtmEventTypes.DeviceDataInfoChanged:
                    SendDeviceDataInfoChangedEvent(systemTag, references);
                    break;
                case ChildDtmEventTypes.GeneralChildDataChanged:
                    ChildDataChangedFinishedCallback(systemTag);
                    break;
                case ChildDtmEventTypes.InstanceDataInfoChanged:
                    SendInstanceDataInfosChangedEvent(systemTag, references);
                    break;
                case ChildDtmEventTypes.InstanceDataValueChanged:
                    SendInstanceDataInfosValueChangedEvent(systemTag, references);
                    break;
                case ChildDtmEventTypes.NetworkDataInfoChanged:
                    SendNetworkDataInfoChangedEvent(systemTag, protocolId, references);
                    break;
                case ChildDtmEventTypes.ProcessDataInfoChanged:
                    SendProcessDataInfoChanged(systemTag, protocolId, references);
                    break;
            }
        }

        private void SendAddresChangedEvent(Guid systemTag, Guid protocolId, 
            FdtList<IdReference> references, bool triggerDataChanged)
        {
            // Forwards only when this container holds the data lock or the data is not locked at
            // all. Otherwise the DTM is not told directly.
            if (this.DtmData.HoldsLock || (!this.DtmData.IsLocked))
            {
                // A DTM without IChildDtmEvents receives nothing, and no log entry is written.
                IChildDtmEvents childDtmEvents = Dtm.ChildDtmEvents;
                if (childDtmEvents != null)
                {
                    LogEvent(LogEventTypeEnum.Info, DtmRuntimeFdt2Resources.IChildDtmEventsAddressInfoChangedCall);
                    childDtmEvents.AddressInfoChanged(systemTag, protocolId);
                }
            }
            else
            {
                LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMPersistence034);
                if (triggerDataChanged)
                {
                    // The change is reported as an IOData data change on DtmData with this DTM's
                    // id.
                    this.DtmData.TriggerDataChangedEvent(ParameterTypes.IOData, this.DtmId);
                }
            }
        }

        private void SendInstanceDataInfosValueChangedEvent(Guid systemTag, FdtList<IdReference> changedItems)
        {
            var childDtmEvents = this.Dtm.ChildDtmEvents;
            if (childDtmEvents != null)
            {
                // Joins the ids with " / " for the log. Example: ids A, B, C give "A / B / C". An
                // empty first id is replaced by the next one, so "", B gives "B".
                string message = string.Empty;
                foreach(IdReference reference in changedItems)
                {
                    string id = reference.Id;
                    if (string.IsNullOrEmpty(message))
                    {
                        message = id;
                    }
                    else
                    {
                        message += " / " + id;
                    }
                }
                // The joined ids only go into the log. The DTM gets the original IdReference list.
                message = string.Format(CultureInfo.InvariantCulture,
                             DtmRuntimeFdt2Resources.IChildDtmEventsInstanceDataValueChangedCall, systemTag, message);
                LogEvent(LogEventTypeEnum.Info, message);
                childDtmEvents.InstanceDataValueChanged(systemTag, changedItems);
            }
        }
        
        private void SendNetworkDataInfoChangedEvent(Guid systemTag, Guid protocolId,
            FdtList<IdReference> changedItems)
        {
            var childDtmEvents = this.Dtm.ChildDtmEvents;
            if (childDtmEvents != null)
            {
                // Same " / " joining as for instance data values, used only for the log message.
                string message = string.Empty;
                foreach (IdReference reference in changedItems)
                {
                    string id = reference.Id;
                    if (string.IsNullOrEmpty(message))
                    {
                        message = id;
                    }
                    else
                    {
                        message += " / " + id;
                    }
                }
                message = string.Format(CultureInfo.InvariantCulture,
                             DtmRuntimeFdt2Resources.IChildDtmEventsNetworkDataInfoChangedCall, systemTag, protocolId, message);
                LogEvent(LogEventTypeEnum.Info, message);
                childDtmEvents.NetworkDataInfoChanged(systemTag, protocolId, changedItems);
            }
        }

        private void SendProcessDataInfoChanged(Guid systemTag, Guid protocolId,
            FdtList<IdReference> changedItems)
        {
            var childDtmEvents = this.Dtm.ChildDtmEvents;
            if (childDtmEvents != null)
            {
                // Joins the changed ids with " / " for the log line, as the other child event
                // senders do.
                string message = string.Empty;
                foreach (IdReference reference in changedItems)
                {
                    string id = reference.Id;
                    if (string.IsNullOrEmpty(message))
                    {
                        message = id;
                    }
                    else
                    {
                        message += " / " + id;
                    }
                }
                message = string.Format(CultureInfo.InvariantCulture,
                             DtmRuntimeFdt2Resources.IChildDtmEventsProcessDataInfoChangedCall, systemTag, protocolId, message);
                LogEvent(LogEventTypeEnum.Info, message);
                childDtmEvents.ProcessDataInfoChanged(systemTag, protocolId, changedItems);
            }
        }

        private void SendInstanceDataInfosChangedEvent(Guid systemTag, FdtList<IdReference> changedItems)
        {
            var childDtmEvents = this.Dtm.ChildDtmEvents;
            if (childDtmEvents != null)
            {
                // Joins the ids with " / " as in the other senders. An empty list leaves the
                // message empty.
                string message = string.Empty;
                foreach (IdReference reference in changedItems)
                {
                    string id = reference.Id;
                    if (string.IsNullOrEmpty(message))
                    {
                        message = id;
                    }
                    else
                    {
                        message += " / " + id;
                    }
                }
                message = string.Format(CultureInfo.InvariantCulture,
                    DtmRuntimeFdt2Resources.IChildDtmEventsInstanceDataInfoChangedCall, systemTag, message);
                LogEvent(LogEventTypeEnum.Info, message);
                childDtmEvents.InstanceDataInfoChanged(systemTag, changedItems);
            }
        }

        private void SendDeviceDataInfoChangedEvent(Guid systemTag, FdtList<IdReference> changedItems)
        {
            var childDtmEvents = this.Dtm.ChildDtmEvents;
            if (childDtmEvents != null)
            {
                // Same joining as above. The DTM receives the unchanged changedItems list.
                string message = string.Empty;
                foreach (IdReference reference in changedItems)
                {
                    string id = reference.Id;
                    if (string.IsNullOrEmpty(message))
                    {
                        message = id;
                    }
                    else
                    {
                        message += " / " + id;
                    }
                }
                message = string.Format(CultureInfo.InvariantCulture,
                    DtmRuntimeFdt2Resources.IChildDtmEventsDeviceDataInfoChangedCall, systemTag, message);
                LogEvent(LogEventTypeEnum.Info, message);
                childDtmEvents.DeviceDataInfoChanged(systemTag, changedItems);
            }
        }

        #endregion IDtmChildEvents Members

        public void RaiseDtmProgressEvent(int percentageComplete, string message, bool isCancelable)
        {
            // Forwards the progress to the container events with this DTM's id. isCancelable tells
            // listeners whether a cancel can be offered.
            this._dtmContainerEvents.OnDtmProgress(this, this.DtmId, percentageComplete, message, isCancelable);
        }

        #region FDT Interface Calls

        /// <summary>
        /// Sets the system GUI label of the DTM.
        /// </summary>
        public void SetSystemGuiLabel()
        {
            // A caption from the environment GUI wins. An empty or null caption falls back to the
            // current DtmTag.
            var dtmTag = GetSystemGuiLabelFromEnvironmentGui();
            if (string.IsNullOrEmpty(dtmTag))
                dtmTag = DtmTag;

            // if label is set in (plugin/application specific) gui module,
            // use this one. Otherwise use variant of current tag
            try
            {
                // Before the DTM exists the label is not pushed, and no error is raised.
                if (this.Dtm != null)
                {
                    string message = string.Format(CultureInfo.InvariantCulture,
                             DtmRuntimeFdt2Resources.IDtmSystemGuiLabelSetting, dtmTag);
                    LogEvent(LogEventTypeEnum.Info, message);
                    this.Dtm.DtmSystemGuiLabel = dtmTag;
                }
            }
            catch (Exception ex)
            {
                // Any failure while setting the label is wrapped in a DTMException. SetDtmTag
                // rethrows it unchanged.
                throw new DTMException(this, DtmId,
                    DtmRuntimeFdt2Resources.DtmExceptionSetDtmSystemGuiLabelFailed, ex);
            }
        }

        public string GetSystemGuiLabelFromEnvironmentGui()
        {
            // Every exception from GetWindowCaption is swallowed, and null is returned so that
            // SetSystemGuiLabel falls back to the tag.
            if (this.Environment != null && this.Environment.EnvironmentGui != null)
            {
                try
                {
                    return this.Environment.EnvironmentGui.GetWindowCaption(this.DtmId, null, false);
                }
                catch { };
            }
            return null;
        }

        /// <summary>
        /// Uploads the parameters from the device.
        /// </summary>
        public void UploadParameters()
        {
            // Goes online with automatic connect first when not online. This happens before the
            // support check, so an unsupported upload can still leave the DTM online.
            GoOnlineWithAutoConnect();

            // Support is reported only while the container state is Online. The upload is refused
            // when the state has not reached Online yet.
            if (!SupportsParameterUpload())
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMFunctions058);
            }
            // One transfer at a time: a pending upload or download blocks a new one.
            if (isUploadOrDownloadInProgress())
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMContainer024);
                throw new InvalidOperationException(DtmContainerResources.DTMContainer024);
            }

            if (IsBusy)
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMContainer064);
                throw new InvalidOperationException(DtmContainerResources.DTMContainer064);
            }
            // The flags are set before Begin so that the in-progress check after the try block
            // sees the upload as running.
            _doUpload = true;
            _uploadCanceled = false;
            var readData = Dtm.OnlineOperations;
            try
            {
                LogEvent(LogEventTypeEnum.Info, DtmRuntimeFdt2Resources.IOnlineOperationBeginReadDataFromDeviceCall);
                // Callers waiting on the handle block from now until the completion callback or
                // the catch below sets it.
                _uploadCancelWaitHandle.Reset();
                OnDtmProgressOperationStarted();
                // The DTM calls the first delegate with progress, which goes out as cancelable,
                // and the second when the read ends.
                _uploadAsyncResult = readData.BeginReadDataFromDevice(
                    delegate(ProgressInfo info, object arg2)
                    {
                        RaiseDtmProgressEvent(info.PercentComplete, info.Message, true);
                    },
                    delegate(IAsyncResult asyncResult)
                    {
                        // success becomes true only when EndReadDataFromDevice returns normally.
                        // Cancellation and every failure report false.
                        bool success = false;
                        try
                        {
                            LogEvent(LogEventTypeEnum.Info,
                                             DtmRuntimeFdt2Resources.IOnlineOperationEndReadDataFromDeviceCall);
                            Dtm.OnlineOperations.EndReadDataFromDevice(asyncResult);
                            success = true;
                            LogEvent(LogEventTypeEnum.Info, "END IOnlineOperation.EndReadDataFromDevice");
                        }
                        catch(FdtOperationCancelledException)
                        {
                            LogEvent(LogEventTypeEnum.Info,
                                             DtmRuntimeFdt2Resources.IOnlineOperationEndReadDataFromDeviceCanceled);
                        }
                        catch(FdtOperationFailedException ex)
                        {
                            // Log exception
                            // inner exception contains reason
                            Exception innerEx = ex.InnerException;
                            while (innerEx != null)
                            {
                                if (innerEx.InnerException == null) break;
                                innerEx = innerEx.InnerException;
                            }

                            if (innerEx is FdtOperationFailedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtOperationFailedException, innerEx);
                            }
                            else if (innerEx is FdtDeviceTypeNotSupportedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.
                                                 ReadDataFromDeviceFdtDeviceTypeNotSupportedException, innerEx);
                            }
                            else if (innerEx is FdtOperationCancelledException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtOperationCancelledException,
                                             innerEx);
                            }
                            else if (innerEx is FdtCommunicationErrorException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtCommunicationErrorException,
                                             innerEx);
                            }
                            else if (innerEx is FdtConnectRefusedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtConnectRefusedException,
                                             innerEx);
                            }
                            else if (innerEx is FdtInvalidUserPermissionsException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.
                                                 ReadDataFromDeviceFdtInvalidUserPermissionsException, innerEx);
                            }
                            else if (innerEx is FdtLockDatasetException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtLockDatasetException,
                                             innerEx);
                            }
                            else if (innerEx is FdtCommitTransactionFailedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtCommitTransactionFailedException,
                                             innerEx);
                            }
                            else if (innerEx is FdtConnectionAbortedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                         DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtConnectionAbortedException,
                                         innerEx);
                            }
                            else if (innerEx is FdtInvalidReferenceException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                         DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtInvalidReferenceException,
                                         innerEx);
                            }
                            else if (innerEx is FdtInvalidStateException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                         DtmRuntimeFdt2Resources.ReadDataFromDeviceFdtInvalidStateException,
                                         innerEx);
                            }
                        }
                        catch(Exception ex)
                        {
                            LogEvent(LogEventTypeEnum.Error,
                                     DtmRuntimeFdt2Resources.ReadDataFromDeviceFailed, ex);
                        }
                        finally
                        {
                            // Runs on every outcome: the async result is dropped so
                            // CancelOperation no longer targets it, progress is closed at 100 %,
                            // and the progress operation is stopped.
                            _uploadAsyncResult = null;
                            RaiseDtmProgressEvent(100, string.Empty, false);
                            OnDtmProgressOperationStopped();
                        }
                        // A cancelled upload finishes without the upload-finished event. Other
                        // outcomes report success or failure.
                        if (!_uploadCanceled)
                        {
                            _dtmContainerEvents.OnDtmUploadFinished(this, DtmId, success);
                        }
                        _uploadCanceled = false;
                        _doUpload = false;
                        // Delayed reset to configuring state
                        SetDtmBusyState(false);
                        // If there is still some one waiting for completing of upload, we can
                        // return with wait handle set. A process which is waiting will now be 
                        // able to return properly.
                        if (_uploadCancelWaitHandle != null)
                        {
                            _uploadCancelWaitHandle.Set();
                        }
                    },
                    null);
            }
            catch (Exception ex)
            {
                // Begin failed: the state is undone and the waiters are released. The original
                // exception is only logged, and the thrown one carries a fixed message.
                OnDtmProgressOperationStopped();

                _uploadAsyncResult = null;
                _uploadCancelWaitHandle.Set();
                _doUpload = false;
                LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt2Resources.ReadDataFromDeviceFailed, ex);
                throw new DTMUploadParameterException(this, DtmId,
                                                      DtmRuntimeFdt2Resources.ReadDataFromDeviceFailed);
            }

            /* DONT CHANGE ORDER */
            if (isUploadOrDownloadInProgress())
            {
                SetDtmBusyState(true);
            }
        }

        /// <summary>
        /// Downloads the parameters in to the device.
        /// </summary>
        public void DownloadParameters()
        {
            // Same order as UploadParameters: go online, check support, refuse overlapping
            // transfers and busy states, then start asynchronously.
            GoOnlineWithAutoConnect();

            // Download support is read from the DTM's online operations and only while the
            // container state is Online.
            if (!SupportsParameterDownload())
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMFunctions059);
            }
            if (isUploadOrDownloadInProgress())
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMContainer024);
                throw new InvalidOperationException(DtmContainerResources.DTMContainer024);
            }

            if (IsBusy)
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMContainer064);
                throw new InvalidOperationException(DtmContainerResources.DTMContainer064);
            }
            // The flags are set before Begin so that the check after the try block sees the
            // download as running.
            _doDownload = true;
            _downloadCanceled = false;
            var writeData = Dtm.OnlineOperations;
            try
            {
                LogEvent(LogEventTypeEnum.Info, DtmRuntimeFdt2Resources.IOnlineOperationBeginWriteDataToDeviceCall);
                // Blocks waiters until the write completes or fails to start.
                _downloadCancelWaitHandle.Reset();
                OnDtmProgressOperationStarted();
                // Progress goes out as cancelable. The second delegate finishes the download on
                // the DTM's completion.
                _downloadAsyncResult = writeData.BeginWriteDataToDevice(
                    delegate(ProgressInfo info, object arg2)
                    {
                        RaiseDtmProgressEvent(info.PercentComplete, info.Message, true);
                    },
                    delegate(IAsyncResult asyncResult)
                    {
                        // Only a normal return from EndWriteDataToDevice counts as success.
                        bool success = false;
                        try
                        {
                            LogEvent(LogEventTypeEnum.Info,
                                             DtmRuntimeFdt2Resources.IOnlineOperationEndWriteDataToDeviceCall);
                            Dtm.OnlineOperations.EndWriteDataToDevice(asyncResult);
                            success = true;
                            LogEvent(LogEventTypeEnum.Info, "END IOnlineOperation.EndWriteDataToDevice");
                        }
                        catch (FdtOperationCancelledException)
                        {
                            LogEvent(LogEventTypeEnum.Info, 
                                DtmRuntimeFdt2Resources.IOnlineOperationEndWriteDataToDeviceCanceled);
                        }
                        catch(FdtOperationFailedException ex)
                        {
                            // Log exception
                            // inner exception contains reason
                            Exception innerEx = ex.InnerException;
                            while (innerEx != null)
                            {
                                if (innerEx.InnerException == null) break;
                                innerEx = innerEx.InnerException;
                            }

                            if (innerEx is FdtOperationFailedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtOperationFailedException,
                                             innerEx);
                            }
                            else if (innerEx is FdtDeviceTypeNotSupportedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.
                                                 WriteDataToDeviceFdtDeviceTypeNotSupportedException, innerEx);
                            }
                            else if (innerEx is FdtOperationCancelledException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.
                                                 WriteDataToDeviceFdtOperationCancelledException, innerEx);
                            }
                            else if (innerEx is FdtCommunicationErrorException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtCommunicationErrorException,
                                             innerEx);
                            }
                            else if (innerEx is FdtConnectRefusedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtConnectRefusedException,
                                             innerEx);
                            }
                            else if (innerEx is FdtInvalidUserPermissionsException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.
                                                 WriteDataToDeviceFdtInvalidUserPermissionsException, innerEx);
                            }
                            else if (innerEx is FdtLockDatasetException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtLockDatasetException,
                                             innerEx);
                            }
                            else if (innerEx is FdtCommitTransactionFailedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.
                                                 WriteDataToDeviceFdtCommitTransactionFailedException, innerEx);
                            }
                            else if (innerEx is FdtConfigurationErrorException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtConfigurationErrorException,
                                             innerEx);
                            }
                            else if (innerEx is FdtNoWriteAccessException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtNoWriteAccessException,
                                             innerEx);
                            }
                            else if (innerEx is FdtConnectionAbortedException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtConnectionAbortedException,
                                             innerEx);
                            }
                            else if (innerEx is FdtInvalidReferenceException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtInvalidReferenceException,
                                             innerEx);
                            }
                            else if (innerEx is FdtInvalidStateException)
                            {
                                LogEvent(LogEventTypeEnum.Error,
                                             DtmRuntimeFdt2Resources.WriteDataToDeviceFdtInvalidStateException,
                                             innerEx);
                            }
                        }
                        catch(Exception ex)
                        {
                            LogEvent(LogEventTypeEnum.Error,
                                     DtmRuntimeFdt2Resources.WriteDataToDeviceFailed, ex);
                        }
                        finally
                        {
                            // Cleared on every outcome so CancelOperation no longer sees a pending
                            // write. Progress is closed at 100 % and stopped.
                            _downloadAsyncResult = null;
                            RaiseDtmProgressEvent(100, string.Empty,false);
                            OnDtmProgressOperationStopped();
                        }
                        // A download cancelled through CancelOperation raises no finished event.
                        if (!_downloadCanceled)
                        {
                            _dtmContainerEvents.OnDtmDownloadFinished(this, DtmId, success);
                        }
                        _downloadCanceled = false;
                        _doDownload = false;
                        // Delayed reset to configuring state
                        SetDtmBusyState(false);
                        // If there is still some one waiting for completing of download, we can
                        // return with wait handle set. A process which is waiting will now be 
                        // able to return properly.
                        if (_downloadCancelWaitHandle != null)
                        {
                            // A null handle after Dispose skips the Set.
                            _downloadCancelWaitHandle.Set();
                        }
                    },
                    null);
            }
            catch (Exception ex)
            {
                // Begin failed: the flags are undone and waiters released, and a
                // DTMDownloadParameterException with a fixed message is thrown.
                OnDtmProgressOperationStopped();

                _downloadAsyncResult = null;
                _downloadCancelWaitHandle.Set();
                _doDownload = false;
                LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt2Resources.WriteDataToDeviceFailed, ex);
                throw new DTMDownloadParameterException(this, DtmId,
                                                        DtmRuntimeFdt2Resources.WriteDataToDeviceFailed);
            }
            /* DONT CHANGE ORDER */
            if (isUploadOrDownloadInProgress())
            {
                SetDtmBusyState(true);
            }
        }

        /// <summary>
        /// Cancels the upload or download operation.
        /// </summary>
        /// <returns>
        /// Returns true if the operation could be canceled, false if not.
        /// </returns>
        public bool CancelOperation()
        {
            // Throws when no transfer is flagged or its async result is already cleared, for
            // example after the completion callback has run.
            if ((!isUploadOrDownloadInProgress()) ||
                (_uploadAsyncResult == null && _downloadAsyncResult == null))
            {
                throw new InvalidOperationException(DtmContainerResources.DTMContainer023);
            }
            // Both pending operations are cancelled if both are present. The flags keep the
            // completion callbacks from raising finished events.
            if (_uploadAsyncResult != null)
            {
                Dtm.OnlineOperations.CancelReadDataFromDevice(_uploadAsyncResult);
                _uploadCanceled = true;
            }
            if (_downloadAsyncResult != null)
            {
                Dtm.OnlineOperations.CancelWriteDataToDevice(_downloadAsyncResult);
                _downloadCanceled = true;
            }
            // Either true is returned or an exception is thrown, never false.
            return true;
        }

        private bool SupportsParameterUpload()
        {
            SupportedTransfer supportedTransfer = SupportedOnlineTransfer;
            // Exact comparison, not a flag test. Example: AllTransfers or ParameterUpload give
            // true, ParameterDownload or NoTransfer give false.
            return supportedTransfer == Fdt.Dtm.SupportedTransfer.ParameterUpload
                   ||
                   supportedTransfer == Fdt.Dtm.SupportedTransfer.AllTransfers;
        }

        private bool SupportsParameterDownload()
        {
            SupportedTransfer supportedTransfer = SupportedOnlineTransfer;
            // Exact comparison. Example: AllTransfers or ParameterDownload give true,
            // ParameterUpload gives false.
            return supportedTransfer == Fdt.Dtm.SupportedTransfer.ParameterDownload
                   ||
                   supportedTransfer == Fdt.Dtm.SupportedTransfer.AllTransfers;
        }

        /// <summary>
        /// Scan for hardware.
        /// </summary>
        /// <param name="completedCallback">The scan result handler which will be called if the scan is finished.</param>
        public void ScanHardware(DTMScanResultHandler completedCallback)
        {
            // Argument and capability checks run before going online, so a refused scan does not
            // connect.
            if (completedCallback == null)
            {
                throw new ArgumentNullException("completedCallback", DtmRuntimeFdt2Resources.DTMProxy070);
            }

            if (!SupportsHardwareScan)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmRuntimeFdt2Resources.DTMProxy069);
            }

            if (IsBusy)
            {
                throw new DTMScanRequestException(this, DtmId, DtmRuntimeFdt2Resources.DTMProxy071);
            }

            try
            {
                GoOnlineWithAutoConnect();
                var hwInfo = Dtm.HardwareInformation;
                // Scans with the first active protocol, or Guid.Empty when no protocol is active.
                var protocolId = GetActiveProtocolId();
                OnDtmProgressOperationStarted();
                // The completion handler travels as the async state, and ScanHardwareFinished
                // reads it back from the IAsyncResult.
                _scanResult = hwInfo.BeginHardwareScan(protocolId,
                    delegate(ProgressInfo info, object arg2)
                    {
                        RaiseDtmProgressEvent(info.PercentComplete, info.Message, false); 
                    },
                    ScanHardwareFinished, completedCallback);
                // Busy is set only after Begin returned. ScanHardwareFinished clears it again.
                SetDtmBusyState(true);
            }
            catch (Exception ex)
            {
                OnDtmProgressOperationStopped();

                // On a failed start only progress is stopped. Busy was not set yet, and
                // _scanResult keeps any earlier value.
                throw new DTMScanRequestException(this, DtmId, DtmRuntimeFdt2Resources.DTMProxy073, ex);
            }
        }

        private void ScanHardwareFinished(IAsyncResult result)
        {
            ScanResultFdt2 scanResult = null;
            // The async state must be the handler supplied to ScanHardware, otherwise an
            // ArgumentException is thrown.
            var completedCallback = result.AsyncState as DTMScanResultHandler;
            if (completedCallback == null)
            {
                throw new ArgumentException(DtmRuntimeFdt2Resources.DTMProxy074, DtmRuntimeFdt2Resources.DTMProxy070);
            }
            try
            {
                // A successful end wraps the scanned devices with state Ok. A failure becomes a
                // result holding the exception and is still delivered.
                scanResult =
                    new ScanResultFdt2(
                        new FdtList<Fdt.Dtm.DeviceScanInfo>(this.Dtm.HardwareInformation.EndHardwareScan(result)),
                        ScanResultStates.Ok);
            }
            catch (Exception ex)
            {
                scanResult = new ScanResultFdt2(ex);
            }
            finally
            {
                // The handler runs first, then the scan is marked finished, busy is cleared and
                // the progress operation stopped.
                completedCallback(this, DtmId, scanResult);
                _scanResult = null;
                SetDtmBusyState(false);
                OnDtmProgressOperationStopped();
            }
        }

        private Guid GetActiveProtocolId()
        {
            // Takes the first entry of the base class's active protocol list. Null or empty lists
            // give Guid.Empty.
            IReadOnlyCollection<BusProtocol> activeProtocols = base.ActiveProtocols;
            if (activeProtocols != null)
            {
                BusProtocol firstActiveProtocol = activeProtocols.FirstOrDefault();
                if (firstActiveProtocol != null)
                {
                    return firstActiveProtocol.ProtocolId;
                }
            }
            return Guid.Empty;
        }

        /// <summary>
        /// Cancels the hardware scan.
        /// </summary>
        /// <returns>
        /// Returns true if the scan could be canceled, false if not.
        /// </returns>
        public bool CancelScanHardware()
        {
            if (!SupportsHardwareScan)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmRuntimeFdt2Resources.DTMProxy071);
            }
            // Cancelling needs a running scan. After ScanHardwareFinished has cleared _scanResult
            // this throws InvalidOperationException.
            if (_scanResult == null)
            {
                throw new InvalidOperationException(DtmRuntimeFdt2Resources.DTMProxy072);
            }
            try
            {
                // Cancellation is only requested here. The DTM's completion still runs
                // ScanHardwareFinished, which reports the outcome.
                this.Dtm.HardwareInformation.CancelHardwareScan(_scanResult);
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId, "Unexpected exception", ex);
            }
            return true;
        }

        #endregion FDT Interface Calls

        #region Working With Ui

        /// <summary>
        /// Closes a gui if it could not be opened be the frame.
        /// </summary>
        /// <param name="uiContainer">The ui container we want to close.</param>
        public void OnGuiOpenFailed(IDtmUiContainerFdt2 uiContainer)
        {
            // Only unregisters the container. Disposal is left to the caller.
            RemoveUiContainer(uiContainer);
        }

        /// <summary>
        /// Searches for the ui container with the specified invoke id and remove it
        /// from the list of container.
        /// </summary>
        /// <param name="invokeId">The invoke id to indentify the ui container.</param>
        public void CloseUiOnFrameRefuseOpenWindow(Guid invokeId)
        {
            IDtmUiContainerFdt2 uiContainer = null;
            lock (_invokeGuiCloseLock)
            {
                // The lookup runs under the lock. An unknown invoke id leaves the method without
                // effect.
                uiContainer = _dtmUiContainers.Find((cont) => cont.InvokeId == invokeId);
            }
            if (uiContainer == null) return;
            _dtmUiContainers.Remove(uiContainer);
            DtmUiContainerAsyncCloseJobFdt2 closeJob = new DtmUiContainerAsyncCloseJobFdt2(uiContainer);
            // Starts a non-forced close. The container is disposed, and a CloseFailed result
            // logged, when the job completes.
            closeJob.Start(false,
                delegate(CloseJobResultFdt2 jobResult)
                {
                    uiContainer.Dispose();
                    LogCloseJobResult(jobResult);
                });
        }

        #endregion Working With Ui

        #region StateMachine Handling

        /// <summary>
        /// Main method of the container which changes state machine state.
        /// </summary>
        protected override void OnStateChanged(Fdt2DtmState newState, OnlineState onlineState)
        {
            // The base class updates its own state first. The switch then sets the container state
            // and the four events, which the Wait helpers and WaitUntilClearChildNotificationLock
            // observe.
            base.OnStateChanged(newState, onlineState);
            switch (newState)
            {
                // Before Running, the configuring and communication events are reset, so
                // WaitForStarted blocks while the upload and download events remain set.
                case Fdt2DtmState.Initial:
                    _containerState = DtmContainerState.NotExisting;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Reset();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Reset();
                    break;
                case Fdt2DtmState.Created:
                    _containerState = DtmContainerState.ContainerCreated;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Reset();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Reset();
                    break;
                case Fdt2DtmState.Initialized:
                    _containerState = DtmContainerState.ContainerCreated;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Reset();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Reset();
                    break;
                // FinishingImport already allows communication, so WaitDtmStarted(true) returns
                // here while WaitDtmStarted(false) keeps waiting.
                case Fdt2DtmState.FinishingImport:
                    _containerState = DtmContainerState.ContainerCreated;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Reset();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Set();
                    break;
                // Running sets all four events, so every wait helper returns and the container
                // reports Offline.
                case Fdt2DtmState.Running:
                    _containerState = DtmContainerState.Offline;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Set();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Set();
                    break;
                case Fdt2DtmState.NotPowered:
                    _containerState = DtmContainerState.Online;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Set();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Set();
                    break;
                // Detected resets only the download event, so WaitUntilClearChildNotificationLock
                // waits, up to its timeout, for this state to end.
                case Fdt2DtmState.Detected:
                    _containerState = DtmContainerState.CommunicationAllowed;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Set();
                    _isReadyForDownloadEvent.Reset();
                    _isCommAllowedEvent.Set();
                    break;
                // Disposing resets the upload event, so WaitDtmReleased blocks until Disposed or
                // Zombie sets it again. Communication is no longer allowed.
                case Fdt2DtmState.Disposing:
                    _containerState = DtmContainerState.Closing;
                    _isReadyForUploadEvent.Reset();
                    _isConfiguringStateEvent.Set();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Reset();
                    break;
                case Fdt2DtmState.Disposed:
                    _containerState = DtmContainerState.Closed;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Set();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Reset();
                    break;
                // Zombie is treated like Disposed: the container is Closed and release waiters are
                // freed. States without a case, such as CommunicationAllowed, leave the container
                // state and events unchanged.
                case Fdt2DtmState.Zombie:
                    _containerState = DtmContainerState.Closed;
                    _isReadyForUploadEvent.Set();
                    _isConfiguringStateEvent.Set();
                    _isReadyForDownloadEvent.Set();
                    _isCommAllowedEvent.Reset();
                    break;
            }
        }

        #endregion StateMachine Handling

        #region DtmContainerBase overrides

        /// <summary>
        /// Override for Network change events
        /// Sends notification to RCP Client if running.
        /// </summary>
        /// <param name="uid">The DTM SystemTag.</param>
        /// <param name="protocolId">The protocol id.</param>
        /// <param name="changedItems">Changed items (in this case: DataSetFormat).</param>
        protected override void OnNetworkDataAddressInfoChanged(Guid uid, Guid protocolId, FdtList<IdReference> changedItems)
        {
            string message = string.Format(CultureInfo.InvariantCulture,
                     DtmRuntimeFdt2Resources.INetworkDataGetAddressInfoCall, protocolId);
            LogEvent(LogEventTypeEnum.Info, message);
            // Reads the new address for this protocol from the DTM and stores it in the FDT 2.0
            // DTM data before notifying anyone.
            var result = this.Dtm.NetworkData.GetAddressInfo(protocolId);
            DtmDataFdt2.SetFdt2BusAddress(protocolId, result);
            // The AddressInfoChanged job goes on the shared dispatcher, which later delivers it to
            // a container through OnChildDtmEvent.
            _childDtmEventDispatcher.AddChildDtmEventJob(
                new ChildDtmEventArguments(ChildDtmEventTypes.AddressInfoChanged, uid,
                          Fdt2DatatypeHelper.ToStringArray(changedItems), protocolId));
            // Pass DtmChanged message to clients
            _dtmContainerEvents.OnDtmChanged(this, DtmId);

            // Address changes raise both DtmChanged and DtmParameterChanged. The other change
            // handlers below raise only the parameter event.
            _dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
        }

        protected override void OnNetworkDataInfoChanged(Guid uid, Guid protocolId, FdtList<IdReference> changedItems)
        {
            // Queued with the protocol id, so the receiver can forward NetworkDataInfoChanged for
            // that protocol.
            _childDtmEventDispatcher.AddChildDtmEventJob(
                new ChildDtmEventArguments(ChildDtmEventTypes.NetworkDataInfoChanged, uid,
                          Fdt2DatatypeHelper.ToStringArray(changedItems), protocolId));
            // Pass DtmChanged message to clients
            _dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
        }

        protected override void OnDeviceDataInfoChanged(Guid uid, FdtList<IdReference> changedItems)
        {
            // Queued without a protocol id. Only the changed item ids travel as strings.
            _childDtmEventDispatcher.AddChildDtmEventJob(
                new ChildDtmEventArguments(ChildDtmEventTypes.DeviceDataInfoChanged, uid,
                          Fdt2DatatypeHelper.ToStringArray(changedItems)));
            // Pass DtmChanged message to clients
            _dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
        }

        protected override void OnInstanceDataValueChanged(Guid uid, FdtList<IdReference> changedItems)
        {
            // The dispatcher delivers the job to OnChildDtmEvent, which forwards
            // InstanceDataValueChanged.
            _childDtmEventDispatcher.AddChildDtmEventJob(
                new ChildDtmEventArguments(ChildDtmEventTypes.InstanceDataValueChanged, uid,
                          Fdt2DatatypeHelper.ToStringArray(changedItems)));
            // Pass DtmChanged message to clients
            _dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
        }

        protected override void OnInstanceDataInfoChanged(Guid uid, FdtList<IdReference> changedItems)
        {
            // The dispatcher delivers the job to OnChildDtmEvent, which forwards
            // InstanceDataInfoChanged.
            _childDtmEventDispatcher.AddChildDtmEventJob(
                new ChildDtmEventArguments(ChildDtmEventTypes.InstanceDataInfoChanged, uid,
                          Fdt2DatatypeHelper.ToStringArray(changedItems)));
            // Pass DtmChanged message to clients
            _dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
        }

        protected override void OnProcessDataChanged(Guid uid, Guid protocolId, FdtList<IdReference> changedItems)
        {
            // Queued as ProcessDataInfoChanged with the protocol id, which OnChildDtmEvent passes
            // on to SendProcessDataInfoChanged.
            _childDtmEventDispatcher.AddChildDtmEventJob(
                new ChildDtmEventArguments(ChildDtmEventTypes.ProcessDataInfoChanged, uid,
                          Fdt2DatatypeHelper.ToStringArray(changedItems), protocolId));
            // Pass DtmChanged message to clients
            _dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
        }

        protected override void OnFunctionsChanged(Guid dtmId, FunctionInfo functionInfo)
        {
            // Replaces the cache, so FunctionInfo and IsFunctionEnabled see the new functions
            // without asking the DTM again.
            _functionInfo = functionInfo;
            _dtmContainerEvents.OnDtmFunctionChanged(this, DtmId);
        }

        protected override void OnChannelsChanged(Guid dtmSystemTag, CommunicationChannelInfo channelInfo)
        {
            lock (_commChannelsLock)
            {
                // Both caches are cleared together, so CommChannelInfos and
                // GetCommunicationChannel rebuild from the DTM on their next use.
                _commChannelInfos = null;
                _commChannels = null;
            }
        }

        protected override void RegisterForDtmDataEvents(MelmeNix.DtmRuntime.Data.IDtmData dtmData)
        {
        }

        protected override void UnregisterFromDtmDataEvents()
        {
        }

        /// <summary>
        /// Sets the visible tag of the dtm container and raises an
        /// OnDataChanged event after setting it.
        /// </summary>
        /// <param name="name">Dtm Name.</param>
        /// <param name="eventIsNeeded">if true a data changed event is raised</param>
        protected void SetDtmTag(string name, bool eventIsNeeded)
        {
            // The tag is stored before anything else, so it persists even when pushing the label
            // fails.
            this.DtmData.XmlParameterTag = name;

            if (eventIsNeeded)
            {
                // DTMException from SetSystemGuiLabel propagates. Other failures only log a
                // warning. The finally block raises DtmChanged in every case.
                try
                {
                    SetSystemGuiLabel();
                    // Reports the change as a Tag data change whose value is the new name.
                    DtmData.TriggerDataChangedEvent(ParameterTypes.Tag, name);
                }
                catch (DTMException) { throw; }
                catch (Exception ex)
                {
                    // No hard fail on setting name
                    string errorText = DtmContainerResources.DTMContainerBase055
                        + DtmContainerResources.BlankString + ex.Message;
                    LogEvent(LogEventTypeEnum.Warning, errorText);
                }
                finally
                {
                    RaiseDtmDataChangedEvent();
                }
            }
        }

        /// <summary>
        /// Informs the clients that the DTM has changed.
        /// </summary>
        protected void RaiseDtmDataChangedEvent()
        {
            // Notifies clients through the container events with this DTM's id.
            _dtmContainerEvents.OnDtmChanged(this, DtmId);
        }

        private void LogCloseJobResult(CloseJobResultFdt2 jobResult)
        {
            // Only failed closes are logged. Refusals and successful closes are silent here.
            if (jobResult.Result == CloseJobResultFdt2.CloseResult.CloseFailed)
            {
                LogEvent(LogEventTypeEnum.Warning, jobResult.Info);
            }
        }

        #endregion DtmContainerBase overrides

        #region Communication Channels

        private static ExecutableReport FindExecutableReport(IEnumerable<ReportItem> InReportItems, int reportId)
        {
            // Depth-first search through nested groups. Example: a group containing report 7
            // returns that report. A miss returns null, and an item that is neither a report nor a
            // group throws NotImplementedException.
            foreach (ReportItem reportItem in InReportItems)
            {
                var report = reportItem as ExecutableReport;
                if (report != null)
                {
                    ExecutableReport executableReport = report;
                    if (executableReport.ReportId != reportId)
                    {
                        continue;
                    }
                    return executableReport;
                }
                var group = reportItem as ReportGroup;
                if (group != null)
                {
                    ExecutableReport executableReport = FindExecutableReport(group.ReportItems, reportId);
                    if (executableReport == null)
                    {
                        continue;
                    }
                    return executableReport;
                }
                throw new NotImplementedException("Unknown Reporting Item type implemented.");
            }
            return null;
        }

        private void HandleChannelItem(IEnumerable<ChannelItem> channelItems,
            ICollection<CommChannelInfo> channelInfos, IDictionary<string, ICommunicationChannel> commChannels)
        {
            // A null item list adds nothing. Module channel groups are searched recursively.
            if (channelItems == null) return;
            foreach (ChannelItem channelItem in channelItems)
            {
                var commChannel = channelItem as CommunicationChannelItem;
                if (commChannel != null)
                {
                    ICommunicationChannel resultChannel;
                    var channelId = commChannel.Id;
                    // Only channels present in the DTM's channel dictionary become infos. An id
                    // without a registered channel is logged as a warning and skipped.
                    if (commChannels.TryGetValue(channelId, out resultChannel))
                    {
                        channelInfos.Add(new CommChannelInfo( commChannel.Id,
                            Fdt2DatatypeHelper.ToBusProtocolCollection(resultChannel.SupportedProtocols)
                            ));
                    }
                    else
                    {
                        LogEvent(LogEventTypeEnum.Warning,
                                 "No communication channel was registered for id: {0}",
                                 channelId);
                    }
                }
                else
                {
                    // Items that are neither communication channels nor module channel groups are
                    // ignored.
                    var channelGroup = channelItem as ModuleChannelGroup;
                    if (channelGroup != null)
                    {
                        HandleChannelItem(channelGroup.ChannelItems, channelInfos, commChannels);
                    }
                }
            }
        }

        private void TryLoadReferenceTypeInfo()
        {
            var deviceTypeInfo = (ITypeInfoProviderFdt2)base.DtmData.DeviceTypeInfo;
            // Nothing to do when a reference is already set. Otherwise the type info is looked up
            // in the catalog and refreshed from it when found.
            if (deviceTypeInfo.DtmRef != null) return;

            IDtmRuntimeFactoryProjectScopeFdt2 factory = IocContainer.Resolve<IDtmRuntimeFactoryProjectScopeFdt2>();
            var provider = factory.GetTypeInfoProviderFromCatalog(deviceTypeInfo.Fdt2TypeInfo);
            if (provider != null)
            {
                DtmData.RefreshTypeInfoFromDtmCatalog(provider);
            }
        }

        private bool ReleaseInternal(bool forced)
        {
            // A DTM in NotPowered or Detected must go offline before it can be released.
            if (this.Fdt2DtmState == Fdt2DtmState.NotPowered || this.Fdt2DtmState == Fdt2DtmState.Detected)
            {
                throw new DTMException(this, DtmId,
                    DtmRuntimeFdt2Resources.DtmExceptionDtmStillInStateCommunictaionSet);
            }

            // The lifetime callback can veto the release, in which case false is returned without
            // notifying it again.
            if (!_lifeTimeCallback.OnContainerReleasing(this))
            {
                return false;
            }

            // An active container is not released. The callback is told the release did not
            // happen.
            if (base.IsActive)
            {
                _lifeTimeCallback.OnContainerReleased(this, false);
                return false;
            }

            try
            {
                // The order matters: wait for the Detected state to end (with timeout), wait until
                // started, request the releasing transition, then wait for Disposing to finish.
                WaitUntilClearChildNotificationLock();
                WaitDtmStarted(false);
                StateXxxToReleasing();
                WaitDtmReleased();
                return true;
            }
            catch (Exception)
            {
                // On failure the callback hears that the release did not happen, and the exception
                // propagates.
                _lifeTimeCallback.OnContainerReleased(this, false);
                throw;
            }
        }

        #endregion Communication Channels

        #region General

        /// <summary>
        /// Gets a list which contains all communication channels of the current selected
        /// DTM container.
        /// </summary>
        /// <returns>
        /// Returns a list of <see cref="CommChannelInfo"/> objects.
        /// </returns>
        private IReadOnlyCollection<CommChannelInfo> GetAllChannelInfos()
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.DTMProxy042);
            List<CommChannelInfo> channelInfosResult = new List<CommChannelInfo>();

            try
            {
                // A DTM without IChannels, channel infos or channel items yields an empty list,
                // not null.
                var resultContainer = this.Dtm.Channels;
                if (resultContainer != null)
                {
                    LogEvent(LogEventTypeEnum.Info, DtmRuntimeFdt2Resources.IChannelsChannelInfosCall);
                    var channelInfo = resultContainer.CommunicationChannelInfos;
                    if (channelInfo != null)
                    {
                        var channelItems = channelInfo.ChannelItems;
                        if (channelItems != null && channelItems.Count > 0)
                        {
                            // Channel items are matched against the DTM's channels by id. Only
                            // matches become infos.
                            HandleChannelItem(channelItems, channelInfosResult, MelmeNix.Runtime.Utilities.Utility.GetDictionary(
                                resultContainer.CommunicationChannels));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any error while reading channels is wrapped in a DTMException with the original
                // as inner exception.
                throw new DTMException(this, DtmId, "Unexpected error while getting communication channels.", ex);
            }

            return channelInfosResult;
        }

        private Dictionary<string, Fdt.Communication.ICommunicationChannel> GetAllCommChannels()
        {
            LogEvent(LogEventTypeEnum.Debug, DtmRuntimeFdt2Resources.DTMProxy042);
            var resultContainer = this.Dtm.Channels;
            // Returns null when the DTM has no IChannels or no channel collection.
            // GetCommunicationChannel then returns null for every id.
            if (resultContainer == null)
            {
                LogEvent(LogEventTypeEnum.Info, DtmRuntimeFdt2Resources.IChannelsNotImplemented);
                return null;
            }
            var communicationChannels = resultContainer.CommunicationChannels;
            if (communicationChannels == null)
            {
                LogEvent(LogEventTypeEnum.Info, DtmRuntimeFdt2Resources.CommunicationChannelsNotAvailable);
                return null;
            }
            // Entries are copied into a dictionary owned by this container, which
            // OnChannelsChanged can discard.
            Dictionary<string, Fdt.Communication.ICommunicationChannel> result = new Dictionary<string, Fdt.Communication.ICommunicationChannel>();
            foreach (var channel in communicationChannels)
            {
                result.Add(channel.Key, channel.Value);
            }
            return result;
        }

        private ICommChannelProxyList GetAllCommChannelProxies()
        {
            CommChannelProxyCollection result = new CommChannelProxyCollection();

            foreach (CommChannelInfo channelInfo in CommChannelInfos)
            {
                // One new proxy per channel info, keyed by channel id. Each proxy refers back to
                // this container.
                result.Add(channelInfo.Id, new CommChannelProxyFdt2(this, channelInfo));
            }

            string message = string.Format(CultureInfo.InvariantCulture,
                    DtmRuntimeFdt2Resources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels,
                    result.Count());
            LogEvent(LogEventTypeEnum.Debug, message);
            return result;
        }

        private Fdt.Dtm.Functions.FunctionInfo GetFunctionInfo(bool useCache)
        {
            // With useCache, a cached value is returned without touching the DTM. Without a cache,
            // the DTM must have IFunctions or DTMFunctionNotSupportedException is thrown.
            if (useCache && _functionInfo != null)
            {
                return _functionInfo;
            }

            var functions = this.Dtm.Functions;
            if (functions == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmRuntimeFdt2Resources.IFunctionNotSupported);
            }

            LogEvent(LogEventTypeEnum.Info, DtmRuntimeFdt2Resources.GetIFunctionFunctionInfoInformation);
            this._functionInfo = functions.FunctionInfo;
            return _functionInfo;
        }

        private void GoOnlineWithAutoConnect()
        {
            // Goes online through the topology only when not online yet, letting it pick the
            // parent connection with an empty parent node id.
            if (!IsOnline)
            {
                GoOnline(ConnectMode.Automatic, string.Empty);
            }
        }

        private ReportInfo GetAvailableReports()
        {
            IReporting reporting;
            try
            {
                // An exception while reading the reporting interface is logged and treated as a
                // missing interface.
                reporting = this.Dtm.Reporting;
            }
            catch (Exception ex)
            {
                string message = string.Format(CultureInfo.InvariantCulture,
                    DtmRuntimeFdt2Resources.IDtmReportingExceptionMessage, ex.GetType().Name, ex.Message);
                LogEvent(LogEventTypeEnum.Exception, message);
                reporting = null;
            }
            // The interface check runs on every call, so DTMFunctionNotSupportedException is
            // thrown even when a report list is cached.
            if (reporting == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmRuntimeFdt2Resources.IReportingNotSupported);
            }

            if (_availableReports != null)
            {
                return _availableReports;
            }

            try
            {
                LogEvent(LogEventTypeEnum.Info, DtmRuntimeFdt2Resources.IReportingAvailableReportsCall);
                // A failure here is logged and the cache stays null, so the next call tries again
                // and GetReport refuses until it succeeds.
                _availableReports = reporting.Reports;
            }
            catch (Exception ex)
            {
                string message = string.Format(CultureInfo.InvariantCulture,
                   DtmRuntimeFdt2Resources.IReportingAvailableReportsExceptionMessage, ex.GetType().Name,
                   ex.Message);
                LogEvent(LogEventTypeEnum.Exception, message);
            }
            return _availableReports;
        }

        private SupportedTransfer GetSupportedTransfer()
        {
            // Outside the Online container state no transfer is offered. Exceptions from the DTM
            // also give NoTransfer.
            if (_containerState != DtmContainerState.Online)
                return Fdt.Dtm.SupportedTransfer.NoTransfer;

            try
            {
                var ioData = this.Dtm.OnlineOperations;
                return ioData != null ? ioData.SupportedTransfers : Fdt.Dtm.SupportedTransfer.NoTransfer;
            }
            catch
            {
                return Fdt.Dtm.SupportedTransfer.NoTransfer;
            }
        }

        private Guid ExecuteUiFunction(UiFunction uiFunction, bool? showSystemGui, bool sync)
        {
            // For a disabled function with an open control container of the same id, that
            // container is focused and its invoke id returned instead of opening a second one.
            if (!IsFunctionEnabled(uiFunction.FunctionId))
            {
                var uiContainer = _dtmUiContainers.FirstOrDefault(ui => ((ExecutableFunction)ui.Function).FunctionId == uiFunction.FunctionId);
                var uiContainerControl = uiContainer as DtmUiContainerFdt2Control;
                if (uiContainerControl != null)
                {
                    uiContainerControl.RequestFocus();
                    return uiContainerControl.InvokeId;
                }
            }
            DtmUiManifest manifest;
            UiFunctionInfo uiFunctionInfo = GetUiFunctionInfoFromFdt2TypeInfo(uiFunction, out manifest);
            var newUiContainer = CreateUiContainerFdt2(manifest, uiFunctionInfo, uiFunction);
            try
            {
                // Synchronous execution, or an explicit true flag, initialises and executes on the
                // calling thread. Otherwise initialisation and execution run asynchronously.
                if (sync || (showSystemGui.HasValue && showSystemGui.Value))
                {
                    newUiContainer.Initialize();
                    newUiContainer.Execute(showSystemGui);
                }
                else
                {
                    newUiContainer.AsyncInitializeAndExecute(showSystemGui);
                }
            }
            catch (Exception)
            {
                // On failure the container is unregistered and disposed before the exception is
                // rethrown.
                RemoveUiContainer(newUiContainer);
                newUiContainer.Dispose();
                throw;
            }
            // The returned invoke id is the key that TryGetUiContainer and
            // CloseUiOnFrameRefuseOpenWindow use to find the container.
            return newUiContainer.InvokeId;
        }

        private void ExecuteCommandFunction(ICommandFunction commandFunction, int functionId, FdtList<FunctionArgument> arguments)
        {
            ExecuteFunctionJobFdt2 executeFunctionJobFdt2 = new ExecuteFunctionJobFdt2(commandFunction, functionId, arguments, this);
            // The busy state is set before the job starts, so IsBusy already blocks transfers and
            // scans while the function runs. FunctionExecuted is the completion handler.
            SetDtmBusyState(true);
            executeFunctionJobFdt2.BeginExecute(FunctionExecuted);
        }

        private void UpdateFunctionExecutionProgress(ProgressInfo info, object asyncState)
        {
            RaiseDtmProgressEvent(info.PercentComplete, info.Message, false);
        }
        private void ReportingGenerateReportFinished(IAsyncResult result)
        {
            // Completion of report generation only stops progress tracking. GetReport's End call
            // collects the result.
            OnDtmProgressOperationStopped();
        }

        private IDtmUiContainerFdt2 CreateUiContainerFdt2(DtmUiManifest manifest, UiFunctionInfo uiFunctionInfo, UiFunction uiFunction)
        {
            // The factory receives this container twice, along with the environment GUI, the
            // manifest and the function info.
            IDtmUiContainerFdt2 uiContainer = DtmUiContainerFactoryFdt2.CreateUiContainer(this, this,
                Environment.EnvironmentGui, manifest, uiFunctionInfo, uiFunction);
            lock (_invokeGuiCloseLock)
            {
                // Registration and the opening event happen under the list lock, so every created
                // container counts toward HasOpenGui until it is removed.
                OnDtmUiOpening(GuidConverter.GuidToString(uiContainer.InvokeId));
                _dtmUiContainers.Add(uiContainer);
            }
            return uiContainer;
        }

        private UiFunctionInfo GetUiFunctionInfoFromFdt2TypeInfo(UiFunction uiFunction, out DtmUiManifest outManifest)
        {
            UiFunctionInfo result = null;
            outManifest = null;
            ITypeInfoProviderFdt2 typeInfo = (ITypeInfoProviderFdt2)base.DtmData.DeviceTypeInfo;
            var manifests = typeInfo.DtmUiManifests;
            if (manifests != null)
            {
                // Picks the first manifest that declares the function id and stops at the first
                // matching entry.
                foreach (DtmUiManifest manifest in manifests)
                {
                    foreach (UiFunctionInfo uiFunctionInfo in manifest.UiFunctionInfos)
                    {
                        if (uiFunctionInfo.FunctionId == uiFunction.FunctionId)
                        {
                            result = uiFunctionInfo;
                            break;
                        }
                    }
                    if (result != null)
                    {
                        outManifest = manifest;
                        break;
                    }
                }
            }
            // No matching manifest, including a DTM without manifests, throws
            // DTMFunctionNotSupportedException naming the function id.
            if (outManifest == null)
            {
                string message = string.Format(CultureInfo.InvariantCulture, 
                    DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionUiManifestNotFoundForSpecifiedUiFunction,
                    uiFunction.FunctionId);
                throw new DTMFunctionNotSupportedException(this, DtmId, message);
            }
            return result;
        }

        private void WaitCommunicationAllowed()
        {
            WaitHandleOpConfiguring(_isCommAllowedEvent);
        }

        private DtmContainerState WaitHandleOpConfiguring(ManualResetEvent inEvent)
        {
            bool hasAccess = false;
            var sync = IocContainer.Resolve<ISynchronizationContext>();
            if (sync != null)
                hasAccess = sync.HasAccess;

            // A caller that owns the UI thread must keep messages flowing, so the wait is split
            // into short slices with message handling between them.
            if (hasAccess)
            {
                // If we operate synchronously, we need to process window messages
                // at certain points in time. Otherwise an UI would not react anymore.
                WpfWindowMessageHook windowsMessageHook = null;
                ProcessWindowsMessageFilter messageFilter = null;
                // While a WinForms message loop runs, the filter drops keyboard and mouse input
                // during the wait so the user cannot trigger new actions.
                if (Application.MessageLoop)
                {
                    messageFilter = new ProcessWindowsMessageFilter();
                    Application.AddMessageFilter(messageFilter);
                }
                
                if (Utility.IsWpfApplication)
                {
                    windowsMessageHook = CreateMessageHookOnWpfDispatcher();
                }

                // Waits 200 ms first, then 100 ms slices with message handling between them until
                // the event is set. There is no timeout.
                bool isSignaled = inEvent.WaitOne(200, false);
                while (!isSignaled)
                {
                    Utility.HandleWindowsMessages();
                    isSignaled = inEvent.WaitOne(100, false);
                }

                // The filter and the WPF hook are switched off once the event is set, which
                // restores normal input.
                if (messageFilter != null)
                {
                    Application.RemoveMessageFilter(messageFilter);
                }
                if (windowsMessageHook != null)
                {
                    windowsMessageHook.UsingFilter = false;
                }
            }
            else
            {
                // Without UI access, the thread blocks until the event is set, again without a
                // timeout.
                inEvent.WaitOne();
            }
            // Returns the container state as it is when the wait ends. WaitForReleased compares it
            // with Closed.
            return _containerState;
        }

        // (The WPF part of WaitHandleOpConfiguring in a method of its own, so that WaitHandleOpConfiguring can be
        // compiled where WPF is missing (Mono); the lines are WaitHandleOpConfiguring's)
        private WpfWindowMessageHook CreateMessageHookOnWpfDispatcher()
        {
            WpfWindowMessageHook windowsMessageHook;
            // In an WPF applications, the windows forms message loop is hijacked and not usable.
            // To dispatch windows messages, we use the wpf-native way by dispatching all messages
            // from the windows message hook to the message handlers of WPF windows.
            Dispatcher mainDispatcher = System.Windows.Application.Current.Dispatcher;
            // A hook created away from the main dispatcher's thread is built on that thread
            // through Invoke.
            if (!mainDispatcher.CheckAccess())
            {
                windowsMessageHook = mainDispatcher.Invoke(new Func<WpfWindowMessageHook>(GetWpfMessageHook));
            }
            else
            {
                windowsMessageHook = GetWpfMessageHook();
            }
            return windowsMessageHook;
        }

        private DtmContainerState WaitDtmReleased()
        {
            // Returns once the upload-ready event is set, which within OnStateChanged happens in
            // every state except Disposing.
            return WaitHandleOpConfiguring(_isReadyForUploadEvent);
        }

        private DtmContainerState WaitDtmStarted(bool keepChannel)
        {
            // keepChannel selects the communication-allowed event instead of the configuring
            // event.
            if (keepChannel)
            {
                return WaitHandleOpConfiguring(_isCommAllowedEvent);
            }
            return WaitHandleOpConfiguring(_isConfiguringStateEvent);
        }

        private void WaitUntilClearChildNotificationLock()
        {
            // Gives up after _guiOpenTimeout milliseconds, 10000 by default, and throws
            // DTMOfflineRequestException.
            if (!_isReadyForDownloadEvent.WaitOne(_guiOpenTimeout))
            {
                throw new DTMOfflineRequestException(this, DtmId, DtmContainerResources.DTMStateMachine071);
            }
        }

        /// <summary>
        /// Indicates if a download or upload function is in progress.
        /// </summary>
        /// <returns>True if operation is in progress.</returns>
        private bool isUploadOrDownloadInProgress()
        {
            // True while either an upload or a download is flagged. CancelOperation and both
            // transfer methods rely on it.
            return this._doUpload || this._doDownload;
        }

        private bool WaitForChildNotificationFinished()
        {
            DynamicWaitEvent waitEvent = new DynamicWaitEvent(true);
            // Budget in milliseconds, 5000 by default, used up in 50 ms steps. Example: 5000
            // allows 100 polls. A budget of 30 ends after one poll and one wait.
            int cTimeout = Settings.GetSetting(SettingsConstFdt2.DtmTimeoutReleaseGui, 5000);
            const int SLEEPTIME = 50;
            bool success = false;
            do
            {
                // Succeeds as soon as the dispatcher reports no running callback job for this DTM.
                // Otherwise it waits 50 ms and counts the step against the budget.
                if (!_childDtmEventDispatcher.HasRunningCallbackJob(this.SystemTag))
                {
                    success = true;
                    break;
                }
                waitEvent.Wait(SLEEPTIME);
                cTimeout -= SLEEPTIME;
            }
            while (cTimeout > 0);
            return success;
        }

        private static WpfWindowMessageHook GetWpfMessageHook()
        {
            WpfWindowMessageHook result = null;
            // Returns null when the WPF application has no main window. WaitHandleOpConfiguring
            // then waits without a hook.
            if (System.Windows.Application.Current.MainWindow != null)
            {
                result = new WpfWindowMessageHook(System.Windows.Application.Current.MainWindow);
                // The filter is active from creation. WaitHandleOpConfiguring switches it off
                // after the wait.
                result.UsingFilter = true;
            }
            return result;
        }

        private bool HasNoIoData(MelmeNix.DtmRuntime.Data.IDtmData data)
        {
            // Null data, null persistent data, null instance data or an empty instance data
            // collection all count as no IO data.
            return (data == null ||
                     data.PersistentData == null ||
                     data.PersistentData.InstanceData == null ||
                     !data.PersistentData.InstanceData.Any());
        }

        public void RemoveUiContainer(IDtmUiContainerFdt2 uiContainer)
        {
            // Unregisters under the list lock without disposing, so callers decide whether to
            // dispose.
            lock (_invokeGuiCloseLock)
            {
                _dtmUiContainers.Remove(uiContainer);
            }
        }

        private void Start()
        {
            // Runs under the same lock as StartDtm's first step, so when queued to the pool it
            // begins only after StartDtm has finished that step.
            lock (_closeGuiCompletedLock)
            {
                StateFromCreatedToInitialized(FrameCallback);
                // A DTM without a tag gets the device type name, without events or a label push,
                // before the label is set.
                if (string.IsNullOrEmpty(DtmTag))
                {
                    SetDtmTag(DtmData.DeviceTypeInfo.Name, false);
                }
                SetSystemGuiLabel();
                // Moves to Running with the restore data. Afterwards the mapping in DtmData is
                // cleared and flushed, and the one-shot fields are reset so that a later start
                // does not restore again.
                StateFromInitializedToRunning(_hasRestored, _restoreHasIoData, _childIdMapping);
                DtmData.ChildIdMapping = null;
                ((IFlushable)DtmData).Flush();
                _hasRestored = false;
                _restoreHasIoData = false;
                _childIdMapping = null;
            }
        }

        /// <summary>
        /// Message filter which suppresses keyboard and mouse input while the container waits.
        /// </summary>
        private sealed class ProcessWindowsMessageFilter : IMessageFilter
        {
            /// <summary>
            /// Inclusive bounds of three message id ranges: keyboard, mouse and non-client mouse.
            /// </summary>
            private const int KeyFirst = 0x0100;
            private const int KeyLast = 0x0108;
            private const int MouseFirst = 0x0200;
            private const int MouseLast = 0x020A;
            private const int NonClientMouseFirst = 0x00A1;
            private const int NonClientMouseLast = 0x00A9;

            public bool PreFilterMessage(ref Message m)
            {
                // Returning true stops WinForms from dispatching the message, so input in any of
                // the three ranges is dropped while the filter is installed.
                return (m.Msg >= KeyFirst && m.Msg <= KeyLast)
                    || (m.Msg >= MouseFirst && m.Msg <= MouseLast)
                    || (m.Msg >= NonClientMouseFirst && m.Msg <= NonClientMouseLast);
            }
        }

        #endregion General

        #region IDtmContainer Members

        /// <summary>
        /// The explicit interface members forward to the base class values.
        /// </summary>
        string IDtmContainer.DtmId
        {
            get { return base.DtmId; }
        }
        string IDtmContainer.SystemGuiLabel
        {
            get { return base.SystemGuiLabel; }
        }
        ITypeInfoProvider IDtmContainer.DtmDeviceTypeInfo
        {
            get { return base.DtmDeviceTypeInfo; }
        }

        MelmeNix.DtmRuntime.Data.IDtmData IDtmContainer.DtmData
        {
            get { return base.DtmData; }
        }

        Referencer IDtmContainer.ClientReferences
        {
            get { return base.ClientReferences; }
        }

        Referencer IDtmContainer.TaskReferences
        {
            get { return base.TaskReferences; }
        }

        Referencer IDtmContainer.DtmReferences
        {
            get { return base.DtmReferences; }
        }

        IDtmProxyEvents IDtmContainer.Events
        {
            get { return base.Events; }
        }

        void IDtmContainer.OnDtmUiOpened(string invokeId)
        {
            OnDtmUiOpened(invokeId);
        }

        #endregion

        #region IDtmLifeTime Members

        Guid IDtmLifeTime.SystemTag
        {
            get { return base.SystemTag; }
        }

        bool IDtmLifeTime.IsActive
        {
            get { return base.IsActive; }
        }

        DateTime IDtmLifeTime.LastAccessUtcTime
        {
            get { return base.LastAccessUtcTime; }
        }

        /// <summary>
        /// Handlers are attached to the base class event, so lifetime listeners receive the base
        /// class's active state changes.
        /// </summary>
        event ActiveStateChangedEvent IDtmLifeTime.ActiveStateChanged
        {
            add { base.ActiveStateChanged += value;  }
            remove { base.ActiveStateChanged -= value; }
        }
        #endregion

        #region IDtmProgressOperationWatcher Members

        /// <summary>
        /// Routes the watcher interface to the base class's progress tracking, which this class
        /// also calls around reports, transfers and scans.
        /// </summary>
        void IDtmProgressOperationWatcher.OnDtmProgressOperationStarted()
        {
            base.OnDtmProgressOperationStarted();
        }

        void IDtmProgressOperationWatcher.OnDtmProgressOperationStopped()
        {
            base.OnDtmProgressOperationStopped();
        }
        #endregion

        #region IDtmActiveProtocolsService Members

        /// <summary>
        /// Reads and writes the base class's active protocol list, whose first entry
        /// GetActiveProtocolId uses for hardware scans.
        /// </summary>
        IReadOnlyCollection<BusProtocol> IDtmActiveProtocolsService.ActiveProtocols
        {
            get { return base.ActiveProtocols; }
            set { base.ActiveProtocols = value; }
        }
        #endregion
    }
}
