using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.Reporting;
using Fdt.Exceptions;
using Fdt.Frame;
using Fdt.FrameComponent.Utilities;
using Fdt.Frame.Storage;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Environments;
using Fdt.Deployment;
using System.Security;
using MelmeNix.Runtime.ComponentInterfaces.Exceptions;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Fdt2Runtime.Project.DtmCallbacks;
using MelmeNix.Runtime.Fdt2Runtime.Project.Messages;
using MelmeNix.Runtime.Fdt2Runtime.Project.Actions;
using MelmeNix.Runtime.Fdt2Runtime.Project.Ui;
using MelmeNix.Runtime.Fdt2Runtime.Frame;
using MelmeNix.Runtime.Fdt2Runtime.Frame.Proxies;
using MelmeNix.Runtime.Ids;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime.Fdt2Runtime.Project
{
    /// <summary>
    /// Container class that manages the life time of a FDT 2.0 DTM.
    /// </summary>
    internal class Fdt2DtmContainer : Fdt2DtmStateMachine, IDisposable
    {
        /// <summary>
        /// Constant for the DtmParameter event.
        /// </summary>
        public const string DtmParameterChangedEvent = "DtmParameter";

        /// <summary>
        /// Constant for the DtmParameter event.
        /// </summary>
        public const string DtmChildParameterChangedEvent = "ChildDtmParameter";

        /// <summary>
        /// FDT 2.0 specific environment.
        /// </summary>
        private readonly IFdt2DtmContainerEnvironment _containerEnvironment;

        /// <summary>
        /// FDT 2.0 frame event dispatcher.
        /// </summary>
        private readonly EventDispatcher _eventDispatcher;

        /// <summary>
        /// The DTM list.
        /// </summary>
        private readonly DtmList _dtmList;

        /// <summary>
        /// Path topology.
        /// </summary>
        private readonly DtmTopology _topology;

        /// <summary>
        /// The internal state of this <see cref="Fdt2DtmContainer" />.
        /// </summary>
        private enum Fdt2DtmContainerState
        {
            /// <summary>
            /// The start state prior to <see cref="StartDtm" />.
            /// </summary>
            Initial,

            /// <summary>
            /// Transition state just after calling <see cref="StartDtm" /> until all involved objects are initialized.
            /// </summary>
            Starting,

            /// <summary>
            /// State after calling <see cref="StartDtm" /> and initializing all objects.
            /// </summary>
            Started,

            /// <summary>
            /// State after calling <see cref="IFrame.GoOnline" />, the DTM has gone online.
            /// </summary>
            CommunicationEnabled,

            /// <summary>
            /// Transition state just after calling <see cref="IFrame.GoOffline" />, until DTM is offline.
            /// </summary>
            GoingOffline,

            /// <summary>
            /// Transition state just after calling <see cref="DisposeRequest" /> until DTM is disposed.
            /// </summary>
            ShuttingDown,

            /// <summary>
            /// The destination state when DTM has been disposed.
            /// </summary>
            Final
        }

        /// <summary>
        /// The sync object for the internal state.
        /// </summary>
        private readonly object _syncRoot = new object();

        /// <summary>
        /// Event is set during the configure state of the DTM.
        /// </summary>
        private readonly ManualResetEvent _configuringEvent = new ManualResetEvent(false);

        /// <summary>
        /// Event is set after starting the DTM finished.
        /// </summary>
        private readonly ManualResetEvent _startingEvent = new ManualResetEvent(true);

        /// <summary>
        /// Event is set after the DTM was disposed.
        /// </summary>
        private readonly ManualResetEvent _shuttingDownEvent = new ManualResetEvent(true);

        /// <summary>
        /// Event is set after the DTM has to go offline.
        /// </summary>
        private readonly ManualResetEvent _goingOfflineEvent = new ManualResetEvent(true);

        /// <summary>
        /// List of all open UI functions.
        /// </summary>
        private readonly List<Fdt2UiContainer> _openUiFunctions;

        /// <summary>
        /// Cached information about the available functions of a DTM.
        /// </summary>
        private FunctionInfo _functionInfo;

        /// <summary>
        /// Cached information about the available reports of a DTM.
        /// </summary>
        private ReportInfo _availableReports;

        /// <summary>
        /// Cached information of all communication channels, which belong to a FDT 2.0 DTM.
        /// </summary>
        private FdtList<CommChannelInfo> _cachedCommChannelInfos;

        /// <summary>
        /// Object is needed to protect entry into critical section while update of LastUpdateCommChannelInfos synchronized.
        /// </summary>
        private readonly object _UpdateCommChannelInfosObject = new object();

        /// <summary>
        /// SyncRoot object for start DTM entry protection
        /// </summary>
        private readonly object _startDtmEntryProtecion = new object();

        /// <summary>
        /// The internal state.
        /// </summary>
        private Fdt2DtmContainerState _internalState;

        /// <summary>
        /// Is initial creation of the dtm instance?
        /// </summary>
        private bool _initNew;

        /// <summary>
        /// Is cloned instance?
        /// </summary>
        private bool _isCloned;

        /// <summary>
        /// The lastest dictionary mapping the old child id to a new cloned child id
        /// </summary>
        private Dictionary<TopologyNode, TopologyNode> _childIdMapping;

        /// <summary>
        /// Lazy initialized <see cref="FrameCallback"/>.
        /// </summary>
        private FrameCallback _frameCallback;

        /// <summary>
        /// Fdt12xInteropFactory instance 
        /// </summary>
        private Ralronex.Fdt100.IDtm _fdt12xInteropDtm;

        /// <summary>
        /// The IAsyncResult for an upload.
        /// </summary>
        private IAsyncResult _uploadAsyncResult;

        /// <summary>
        /// Indicates whether an upload is running.
        /// </summary>
        private bool _uploadIsRunning;

        /// <summary>
        /// Indicates whether upload is cancelled.
        /// </summary>
        private bool _uploadCanceled;

        /// <summary>
        /// Object signals that upload is finished
        /// </summary>
        private DynamicWaitEvent _uploadFinishedEvent = new DynamicWaitEvent(true, true);

        /// <summary>
        /// The IAsyncResult for a download.
        /// </summary>
        private IAsyncResult _downloadAsyncResult;

        /// <summary>
        /// Indicates whether an download is running.
        /// </summary>
        private bool _downloadIsRunning;

        /// <summary>
        /// Indicates whether download is cancelled.
        /// </summary>
        private bool _downloadCanceled;

        /// <summary>
        /// Object signals that download is finished.
        /// </summary>
        private DynamicWaitEvent _downloadFinishedEvent = new DynamicWaitEvent(true, true);

        /// <summary>
        /// The async result for the hardware scan.
        /// </summary>
        private IAsyncResult _hardwareScanResult;

        /// <summary>
        /// Gets a value indicating whether this <see cref="Fdt2DtmContainer" /> instance is running.
        /// </summary>
        /// <value><c>true</c> if this instance is running; otherwise, <c>false</c>.</value>
        public override bool IsRunning
        {
            get
            {
                return DTMState != Fdt2DtmState.Initial;
            }
        }

        /// <summary>
        /// Gets the function info from the DTM.
        /// </summary>
        /// <value>The function info.</value>
        public FunctionInfo FunctionInfo
        {
            get
            {
                return GetFunctionInfo(true);
            }
        }

        /// <summary>
        /// Gets the reports supported by the DTM.
        /// </summary>
        /// <value>Provides access for DTM supported reports.</value>
        public ReportInfo AvailableReports
        {
            get
            {
                return GetAvailableReports();
            }
        }

        /// <summary>
        /// Gets CommunicationChannelInfo entries.
        /// </summary>
        /// <value>A list of all the communication channels which are available to the DTM.</value>
        public override FdtList<CommChannelInfo> CommChannelInfos
        {
            get
            {
                // The channel list is read from the DTM on first access and then served from the
                // cache until OnChannelsChanged rebuilds it.
                lock (_UpdateCommChannelInfosObject)
                {
                    if (_cachedCommChannelInfos == null)
                        _cachedCommChannelInfos = GetCommChannelInfos();
                    return _cachedCommChannelInfos;
                }
            }
        }

        /// <summary>
        /// Gets the communication channel proxies for the CommunicationChannelTabHandler.
        /// </summary>
        /// <value>The communication channel proxies.</value>
        public ICommChannelProxyList CommChannelProxies
        {
            get
            {
                return GetCommChannelProxies();
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has an open Graphical User Interface.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance has open GUI; otherwise, <c>false</c>.
        /// </value>
        public bool HasOpenGui
        {
            get
            {
                return _openUiFunctions.Count > 0;
            }
        }

        /// <summary>
        /// Gets or sets the used DTM data XML parameter tag.
        /// </summary>
        /// <value>The XML DTM data parameter tag.</value>
        public string DtmTag
        {
            get
            {
                return DtmData.XmlParameterTag;
            }
            set
            {
                SetDtmTag(value, true);
            }
        }

        /// <summary>
        /// Gets the supported online transfer modes.
        /// </summary>
        /// <value>The supported online transfer.</value>
        public SupportedTransfer SupportedOnlineTransfer
        {
            get
            {
                return GetSupportedOnlineTransfer();
            }
        }

        /// <summary>
        /// Should the indentification area be shown when opening the UI functions.
        /// </summary>
        public bool ShowIdentificationArea { get; set; }
        
        /// <summary>
        /// Gets the frame callback interface.
        /// </summary>
        /// <value>The frame callback interface.</value>
        public Fdt.Frame.IFrame FrameCallback
        {
            get
            {
                return _frameCallback ?? (_frameCallback = new FrameCallback(this));
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has an active parent.
        /// </summary>
        /// <value><c>true</c> if this instance has active parent; otherwise, <c>false</c>.</value>
        public override bool HasActiveParent
        {
            get
            {
                var topologyNode = TopologyNode;
                if (topologyNode != null)
                {
                    var parents = topologyNode.ParentNodes;
                    // A parent counts as active if any parent node id, converted to a GUID, is
                    // active in the lifetime manager. A DTM with no topology node has none.
                    return parents.Any(parent => _lifeTimeCallback.IsDtmActive(GuidConverter.StringToGuid(parent.NodeID)));
                }

                return false;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has an active child.
        /// </summary>
        /// <value><c>true</c> if this instance has active child; otherwise, <c>false</c>.</value>
        public override bool HasActiveChild
        {
            get
            {
                var topologyNode = TopologyNode;
                if (topologyNode != null)
                {
                    var children = topologyNode.ChildNodes;
                    // The same check as HasActiveParent, applied to the child nodes.
                    return children.Any(child => _lifeTimeCallback.IsDtmActive(GuidConverter.StringToGuid(child.NodeID)));
                }

                return false;
            }
        }

        /// <summary>
        /// Gets whether the DTM supports a hardware scan.
        /// </summary>
        /// <value>True if the DTM supports a hardware scan, otherwise false.</value>
        public bool SupportsHardwareScan
        {
            get
            {
                return Dtm.HardwareInformation != null;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the dtm scans for hardware.
        /// </summary>
        /// <value><c>true</c> if the dtm scans for hardware; otherwise, <c>false</c>.</value>
        public bool IsScanningForHardware
        {
            get
            {
                return _hardwareScanResult != null;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance can be disposed.
        /// </summary>
        /// <value><c>true</c> if this instance can be disposed; otherwise, <c>false</c>.</value>
        protected override bool CanBeDisposed
        {
            // The DTM may be disposed only when there is no active data transaction, no open UI
            // and no running frame callback, and the DTM is neither Initial nor online nor going
            // offline.
            get
            {
                if (DtmData.HasActiveTransaction)
                {
                    return false;
                }

                if (HasOpenGui)
                {
                    return false;
                }

                if (_eventDispatcher.HasRunningCallbackJob(SystemTag))
                {
                    return false;
                }

                // Initial is excluded as well as the online states, so a container that was never
                // started does not count as disposable.
                if (Fdt2DtmState == Fdt2DtmState.Initial || Fdt2DtmState == Fdt2DtmState.CommunicationAllowed || Fdt2DtmState == Fdt2DtmState.StoppingCommunication)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// Gets the topology node of this DTM.
        /// </summary>
        /// <value>The topology node.</value>
        private ITopologyNode TopologyNode
        {
            get
            {
                return _topology.FindNodeInternal(DtmId);
            }
        }

        /// <summary>
        /// Gets the name of the project.
        /// </summary>
        /// <value>The name of the project.</value>
        internal string ProjectName
        {
            get
            {
                return _topology.ProjectName;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt2DtmContainer" /> class using the FDT object model.
        /// </summary>
        /// <param name="baseAspects">The baseaspects.</param>
        /// <param name="containerEnvironment">The container environment.</param>
        /// <param name="lifeTimeCallback">The life time callback.</param>
        /// <param name="startArgs">The start arguments.</param>
        public Fdt2DtmContainer(BaseAspects baseAspects, IFdt2DtmContainerEnvironment containerEnvironment, IDtmLifeTimeCallback lifeTimeCallback, StartDtmContainerArgs startArgs)
            : base(baseAspects, lifeTimeCallback, startArgs.DtmData, ((DtmTopology)containerEnvironment.FrameProject.Topology).ProjectName)
        {
            _containerEnvironment = containerEnvironment;
            ShowIdentificationArea = true;
            _openUiFunctions = new List<Fdt2UiContainer>();
            // A DTM counts as newly created when it was not loaded from the database, or when it
            // was loaded but has no instance data entries.
            _initNew = !startArgs.IsLoadedFromDatabase || IsInstanceDataNullOrEmpty(startArgs.DtmData);
            _isCloned = startArgs.IsCloned;
            _childIdMapping = startArgs.ChildIdMapping;
            _internalState = Fdt2DtmContainerState.Initial;
            _eventDispatcher = _containerEnvironment.EventDispatcher;
            _dtmList = (DtmList)_containerEnvironment.FrameProject.DTMs;
            _topology = (DtmTopology)_containerEnvironment.FrameProject.Topology;
            Environment = _containerEnvironment.Environment;

            // A copy of the IoC container is taken so the registrations below stay local to this
            // container.
            IocContainer = IocContainer.CreateCopy();
            IocContainer.RegisterInstance<IDtmContainer>(this, false);
            IocContainer.RegisterInstance(_containerEnvironment, false);
        }

        /// <summary>
        /// Disposes this instance.
        /// </summary>
        public void Dispose()
        {
            // The wait events are set to null after disposal so late completion callbacks can
            // detect this through their null checks.
            if (_downloadFinishedEvent != null)
                _downloadFinishedEvent.Dispose();
            _downloadFinishedEvent = null;
                
            if (_uploadFinishedEvent != null)
                _uploadFinishedEvent.Dispose();
            _uploadFinishedEvent = null;

            if(_goingOfflineEvent != null)
                _goingOfflineEvent.Close();

            if (_shuttingDownEvent != null)
                _shuttingDownEvent.Close();

            if (_configuringEvent != null)
                _configuringEvent.Close();

            if (_startingEvent != null)
                _startingEvent.Close();
        }

        /// <summary>
        /// Executes the command function by using the <see cref="ICommandFunction" /> interface of the DTM.
        /// </summary>
        /// <param name="commandFunction">The command function.</param>
        /// <param name="functionArguments">The function arguments.</param>
        public void ExecuteCommandFunction(CommandFunction commandFunction, FdtList<FunctionArgument> functionArguments)
        {
            var messageText = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.ExecutingICommandFunction, commandFunction.Label);
            LogEvent(LogEventTypeEnum.fdtInfo, messageText);

            var commandFunctionExecutor = Dtm.CommandFunction;
            if (commandFunctionExecutor == null)
            {
                // Should not happen
                var msg = "Execute a Command Function but the target DTM does not implement the interface ICommandFunction.";
                LogEvent(LogEventTypeEnum.error, msg);
                throw new DTMException(this, DtmId, msg);
            }

            ExecuteCommandFunction(commandFunctionExecutor, commandFunction.FunctionId, functionArguments);
        }

        /// <summary>
        /// Executes the UI command function by using the <see cref="ICommandFunction" /> interface of the DTM.
        /// </summary>
        /// <param name="commandFunction">The command like UI function.</param>
        /// <param name="functionArguments">The function arguments.</param>
        /// <exception cref="System.ArgumentException">If the specified function is no Command UI function.</exception>
        public void ExecuteUiCommandFunction(UiFunction commandFunction, FdtList<FunctionArgument> functionArguments)
        {
            DtmUiManifest uiManifest;
            var uiFunctionInfo = GetUiFunctionInfo(commandFunction, out uiManifest);

            if (!(uiFunctionInfo is UiCommandFunctionInfo))
            {
                throw new ArgumentException("The specified UI Function is not a Command UI Function.", "commandFunction");
            }

            // The cast assumes that a command UI function info always makes the factory produce an
            // Fdt2CommandUiContainer.
            var uiContainer = (Fdt2CommandUiContainer)CreateUiContainer(uiManifest, uiFunctionInfo, commandFunction);
            uiContainer.Initialize();
            var commandFunctionExecutor = uiContainer.CommandFunction;
            if (commandFunctionExecutor == null)
            {
                throw new DTMException(this, DtmId, "The DTM Command UI Function object should implement the interface ICommandFunction.");
            }

            string messageText = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.ExecutingICommandFunction, commandFunction.Label);
            LogEvent(LogEventTypeEnum.fdtInfo, messageText);
            ExecuteCommandFunction(commandFunctionExecutor, commandFunction.FunctionId, functionArguments);
        }

        /// <summary>
        /// Executes the specified DocumentFunction by using the System.Diagnostics.Process class.
        /// </summary>
        /// <param name="documentFunction">The document function.</param>
        public void ExecuteDocumentFunction(DocumentFunction documentFunction)
        {
            if (documentFunction == null)
            {
                throw new ArgumentNullException("documentFunction");
            }

            // A missing document or path is logged as "(null)" and the method returns without
            // starting a process.
            string message = documentFunction.Document != null && documentFunction.Document.PathOrUrl != null
                             ? documentFunction.Document.PathOrUrl.ToString()
                             : "(null)";
            string messageText = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2DtmContainerExecuteDocumentFunctionOpenDocument, message);

            LogEvent(LogEventTypeEnum.fdtInfo, messageText);
            if (documentFunction.Document == null)
            {
                return;
            }

            if (documentFunction.Document.PathOrUrl == null)
            {
                return;
            }

            // Open file with standard operating system association
            var process = new Process
            {
                StartInfo =
                {
                    UseShellExecute = true,
                    FileName = documentFunction.Document.PathOrUrl.ToString()
                }
            };

            process.Start();
        }

        /// <summary>
        /// Gets the report object with the given Id.
        /// </summary>
        /// <param name="reportId">The report id.</param>
        /// <param name="directoryPath">The directory where the report should be generated.</param>
        /// <returns>
        /// The unc path of the generated report item.
        /// </returns>
        public string GetReport(int reportId, Uri directoryPath)
        {
            if (directoryPath == null)
            {
                throw new ArgumentNullException("directoryPath", RuntimeFrameResources.ArgumentNullExceptionStorageDirectoryIsNull);
            }

            // The report id must be in the cached report list. AvailableReports has to be read
            // before this call, because the cache is filled only there.
            if (_availableReports == null || GetReportItemById(_availableReports.AvailableReports, reportId) == null)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionSpecifiedReportDoesNotExist);
            }

            try
            {
                var messageText = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.CallIReportingGenerateReport, reportId);
                LogEvent(LogEventTypeEnum.fdtInfo, messageText);
                OnDtmProgressOperationStarted();
                var reporting = Dtm.Reporting;
                // Begin and End are called back to back, so report generation blocks the caller
                // until the path is returned.
                var path = reporting.EndGenerateReport(reporting.BeginGenerateReport(reportId, directoryPath, GetReportProgressCallback, GetReportFinishedCalback, null));
                return path;
            }
            catch (Exception exception)
            {
                // On success, progress is stopped by GetReportFinishedCalback. On failure it is
                // stopped here, because the finished callback may never run.
                OnDtmProgressOperationStopped();
                throw RuntimeFrameException.GetCausalException(this, RuntimeFrameResources.RuntimeFrameExceptionGeneratingReportFailed, exception);
            }
        }

        /// <summary>
        /// Starts the DTM.
        /// </summary>
        public override void StartDtm()
        {
            bool canStart = false;

            // The state check and the move to Starting happen under _syncRoot. Because of this,
            // only the first caller in the Initial state runs the start sequence, and concurrent
            // callers return early.
            lock (_syncRoot)
            {
                if (_internalState == Fdt2DtmContainerState.Initial)
                {
                    _internalState = Fdt2DtmContainerState.Starting;
                    canStart = true;
                    // UpdateDtmRef must run before ValidateDtmIsInstalled, so the type info is
                    // refreshed from the catalog before it is checked.
                    UpdateDtmRef();
                    ValidateDtmIsInstalled();
                }
                else if (_internalState == Fdt2DtmContainerState.Starting)
                {
                    // Call from parent container 
                    ValidateDtmIsInstalled();
                }
            }

            if (!canStart)
            {
                return;
            }

            lock (_startDtmEntryProtecion)
            {
                LogEvent(LogEventTypeEnum.info, RuntimeFrameResources.Fdt2DtmContainerStartDtmStartingDtm);

                // Create synchronous objects
                StateFromInitialToCreated();

                // Initializes DTM api and set security context
                Action startDtmFunc = () =>
                {
                    // The lambda takes the same lock again. On the synchronous path the lock is
                    // re-entered, because Monitor is re-entrant. On the thread-pool path the
                    // lambda waits until the outer lock is released.
                    lock (_startDtmEntryProtecion)
                    {
                        StateFromCreatedToInitialized(FrameCallback);
                        // If no tag has been stored, the device type name becomes the tag. The DTM
                        // is not informed, because SetSystemGuiLabel follows directly.
                        if (string.IsNullOrEmpty(DtmTag))
                        {
                            SetDtmTag(DtmData.DeviceTypeInfo.Name, false);
                        }

                        SetSystemGuiLabel();

                        // 3. Transit from Initialized to running
                        StateFromInitializedToRunning(_initNew, _isCloned, _childIdMapping);
                        // The child id mapping is cleared on DtmData before Flush, so the cleared
                        // mapping is persisted.
                        DtmData.ChildIdMapping = null;
                        DtmData.Flush();
                        _initNew = false;
                        _isCloned = false;
                        _childIdMapping = null;
                    }
                };
                bool enqeueWork = false;
                ISynchronizationContext synchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
                if (synchronizationContext != null)
                {
                    enqeueWork = synchronizationContext.HasAccess;
                }

                // HasAccess is true when the caller is on the frame's synchronization context. In
                // that case the start work is moved to a thread-pool thread. Exceptions there are
                // only logged, never rethrown to the caller of StartDtm.
                if (enqeueWork)
                {
                    //just walk around for dtm fallback dtm  and dll functions dtm throw COM exception：This message filter cannot test for outgoing COM calls within initialize function
                    ThreadPool.QueueUserWorkItem((state) =>
                    {
                        try
                        {
                            startDtmFunc();
                        }
                        catch (Exception ex)
                        {
                            string msg = string.Format("Start DTM failed: {0}.", ex.Message);
                            LogEvent(LogEventTypeEnum.error, msg, ex);
                        }
                    });
                }
                else
                {
                    startDtmFunc();
                } 
            }
        }

        /// <summary>
        /// Waits until the DTM is started.
        /// </summary>
        /// <param name="isGettingParentForChild">True if this function is used to call <see cref="GetParentForChild"/>,
        /// to avoid dead lock if the dtm was not already started.</param>
        /// <returns>
        /// 	<c>true</c> if the DTM was correctly started; otherwise, <c>false</c>.
        /// </returns>
        public override bool WaitForStarted(bool isGettingParentForChild = false)
        {
            if (isGettingParentForChild)
            {
                // Waiting for Configuring instead of Running avoids a wait cycle: the parent may
                // still be starting while it serves a child's request for its parent.
                WaitForConfiguringState();
            }
            else
            {
                WaitWhileStarting();
            }

            // This comparison relies on the declaration order of Fdt2DtmState. True means the
            // state has reached the target (Configuring or Running) and has not yet reached
            // Releasing.
            var isRunning = isGettingParentForChild ? Fdt2DtmState.Configuring : Fdt2DtmState.Running;
            var state = Fdt2DtmState;
            return state >= isRunning && state < Fdt2DtmState.Releasing;
        }

        /// <summary>
        /// Blocks until the dtm is released
        /// </summary>
        public override bool WaitForReleased()
        {
            var state = WaitWhileShuttingDown();
            return state == Fdt2DtmContainerState.Final;
        }

        /// <summary>
        /// Closes the UI on <see cref="IFrame.OpenWindow" /> was refused because the UI is already running.
        /// </summary>
        /// <param name="invokeId">The invoke id.</param>
        public void CloseUiOnFrameRefuseOpenWindow(Guid invokeId)
        {
            Fdt2UiContainer uiContainer = null;
            lock (_syncRoot)
            {
                uiContainer = _openUiFunctions.Find(it => it.InvokeId == invokeId);
            }

            if (uiContainer == null)
            {
                return;
            }

            // The UI is removed from the list and reported as closed before the asynchronous
            // close, so a new open request is not blocked by it.
            lock (_syncRoot)
            {
                _openUiFunctions.Remove(uiContainer);
            }
            OnDtmUiClosed(GuidConverter.GuidToString(uiContainer.InvokeId));
            var job = new Fdt2UiContainerAsyncCloseJob(uiContainer);
            // The container is disposed in the completion callback only after the close job ends.
            job.Start(false, result =>
            {
                uiContainer.Dispose();
                LogWarningOnCloseUiWithException(result);
            });
        }

        /// <summary>
        /// Logs the warning on close UI with exception.
        /// </summary>
        /// <param name="result">The result.</param>
        private void LogWarningOnCloseUiWithException(Fdt2CloseJobResult result)
        {
            if (result.Result == Fdt2CloseJobResult.CloseResult.UiHasThrownUnexpectedException)
            {
                LogEvent(LogEventTypeEnum.warning, result.Info);
            }
        }
        
        /// <summary>
        /// Closes all graphical user interfaces registered for this container.
        /// </summary>
        /// <param name="wait">when function returns all UI closing finished if set to true otherwise close is async</param>
        /// <param name="force">Set to true to force closing.</param>
        public void CloseAllGuis(bool wait, bool force)
        {
            var closeJobs = new List<Fdt2UiContainerAsyncCloseJob>();

            var hasExeptionCloseFail = false;
            var hasInvalidStateCloseFail = false;
            List<Fdt2UiContainer> uiContainerList;

            lock (_syncRoot)
            {
                // A snapshot is taken under the lock because closing a UI removes it from
                // _openUiFunctions through OnUiContainerClosed.
                uiContainerList = new List<Fdt2UiContainer>(_openUiFunctions);
            }

            foreach (var uiContainer in uiContainerList)
            {
                try
                {
                    var uiContainerAsyncCloseJob = new Fdt2UiContainerAsyncCloseJob(uiContainer);
                    // All close jobs are started before any is awaited, so the UIs close in
                    // parallel.
                    uiContainerAsyncCloseJob.Start(force, null);
                    closeJobs.Add(uiContainerAsyncCloseJob);
                }
                catch (FdtInvalidStateException)
                {
                    hasInvalidStateCloseFail = true;
                }
                catch (Exception)
                {
                    hasExeptionCloseFail = true;
                }
            }

            if (wait)
            {
                bool hasClosedByUser = false;
                foreach (var closeJob in closeJobs)
                {
                    var result = closeJob.WaitForFinish();
                    if (result.Result == Fdt2CloseJobResult.CloseResult.CanceledByUi)
                    {
                        hasClosedByUser = true;
                    }
                }

                // When forced, a refusal by the user or a failed close never throws.
                if (!force && (hasClosedByUser || hasInvalidStateCloseFail || hasExeptionCloseFail))
                {
                    throw new DTMException(this, DtmId, RuntimeFrameResources.DtmExceptionAtLeastOneUiCouldNotBeClosed);
                }
            }
        }

        /// <summary>
        /// Calls  GeneralChildDataChanged
        /// </summary>
        /// <param name="childSystemTag">The child system tag.</param>
        public void OnGeneralChildDataChanged(Guid childSystemTag)
        {
            try
            {
                var childDtmEvents = Dtm.ChildDtmEvents;
                if (childDtmEvents != null)
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, "Calling IChildDtmEvents.GeneralChildDataChanged");
                    childDtmEvents.GeneralChildDataChanged(childSystemTag);
                }
            }
            catch (Exception ex)
            {
                string msg = string.Format(CultureInfo.InvariantCulture, CommChannelContainerResources.AddressInfoChangedEventJobExceptionWhileForwardingNotificationToParent, ex);
                LogEvent(LogEventTypeEnum.exception, msg, ex);
            }
        }

        /// <summary>
        /// Stops the DTM.
        /// </summary>
        /// <param name="forced">if set to <c>true</c> the Dtm will be forced to shutdown. Only the DTM Administrator may force.</param>
        /// <exception cref="DTMContainerException" />
        public void DisposeRequest(bool forced)
        {
            // Each check in this method throws unless forced. When forced, it logs a warning and
            // continues, so a forced request always reaches the final step.
            if (DtmData.HasActiveTransaction)
            {
                if (!forced)
                {
                    throw new RuntimeFrameException(this, "Can't shutdown the DTM because it has active transaction.");
                }

                LogEvent(LogEventTypeEnum.warning, "Force shutdown DTM while it has active transaction.");
            }

            if (_eventDispatcher.HasRunningCallbackJob(SystemTag))
            {
                if (!forced)
                {
                    throw new RuntimeFrameException(this, "Can't shutdown the DTM because it is accessing frame callback interfaces.");
                }

                LogEvent(LogEventTypeEnum.warning, "Force shutdown DTM while it has running frame callbacks.");
            }

            if (IsBusy)
            {
                if (!forced)
                {
                    throw new RuntimeFrameException(this, string.Format(CultureInfo.InvariantCulture, "\n{0}", DTMContainerResources.DTMContainer061));
                }

                LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMContainer062);
            }

            // Online states are those at or above Configuring in the enum order; the topology
            // takes the DTM offline before its GUIs are closed.
            if (DTMState >= Fdt2DtmState.Configuring)
            {
                //We are forcing the dtm offline
                _topology.SetDtmOffline(DtmId, forced);
            }

            // Closing waits for every UI. When not forced, it throws if any UI refused or failed
            // to close.
            CloseAllGuis(true, forced);

            if (ClientReferences.HasReference)
            {
                if (!forced)
                {
                    string nl = System.Environment.NewLine;
                    string msg = string.Format(CultureInfo.InvariantCulture, "{0}{1}{2}", DTMContainerResources.DTMContainer059, nl, string.Join(nl, ClientReferences.GetReferenceInfo()));
                    throw new DTMStillInUseException(this, DtmId, msg);
                }

                LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMContainer060);
            }

            if (!WaitForAllJobsDone())
            {
                if (!forced)
                {
                    throw new RuntimeFrameException(this, string.Format(CultureInfo.InvariantCulture, "\n{0}", DTMContainerResources.DTMContainer066));
                }

                LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMContainer067);
            }

            // If a UI is still open, for example after a forced close that a UI refused,
            // ShutdownDtm is skipped without an error.
            if (!HasOpenGui)
            {
                ShutdownDtm(forced);
            }
        }

        /// <summary>
        /// Releases this instance.
        /// </summary>
        /// <returns>True if dtm was released, otherwise false.</returns>
        public override bool Release()
        {
            return ShutdownDtm(false);
        }

        /// <summary>
        /// Gets the process data info for the specified protocol.
        /// </summary>
        /// <param name="protocolId">The protocol id.</param>
        /// <returns>The process data info.</returns>
        public ProcessDataInfo GetProcessDataInfo(Guid protocolId)
        {
            LogEvent(LogEventTypeEnum.info, RuntimeFrameResources.FdtDtmIoGetProcessDataCall);
            ProcessDataInfo processDataInfo = null;
            var processData = Dtm.ProcessData;
            if (processData != null)
            {
                // Begin and End are called back to back, so the call blocks. A DTM without process
                // data returns null.
                processDataInfo = processData.EndGetProcessData(processData.BeginGetProcessData(protocolId, null, null));
            }

            return processDataInfo;
        }

        /// <summary>
        /// Creates an FDT 1.2.x Interop DTM (if not already present)
        /// </summary>
        /// <param name="channelProtocolIds">The channel protocol IDs.</param>
        public void CreateInteropDtm(IEnumerable<Guid> channelProtocolIds)
        {
            // The interop DTM is created once per container; later calls keep the first instance
            // and ignore the new protocol ids.
            if (_fdt12xInteropDtm == null)
            {
                IFdtInteropManager interopManager = IocContainer.Resolve<IFdtInteropManager>();
                _fdt12xInteropDtm = interopManager.CreateFdt12xDtm(this, channelProtocolIds);
            }
        }

        /// <summary>
        /// Executes the UI command function by using the IUI interface of the DTM.
        /// </summary>
        /// <param name="uiFunction">The UI function.</param>
        /// <returns>The invoke id or null if UI could not be shown.</returns>
        public Guid ExecuteUiFunction(UiFunction uiFunction)
        {
            return ExecuteUiControlFunction(uiFunction);
        }

        /// <summary>
        /// Executes the UI command function by using the IUI interface of the DTM.
        /// </summary>
        /// <param name="uiFunction">The UI function.</param>
        /// <param name="modal">Indication whether the UI should open modally.</param>
        /// <returns>The invoke id or null if UI could not be shown.</returns>
        public Guid ExecuteUiFunction(UiFunction uiFunction, bool modal)
        {
            return ExecuteUiControlFunction(uiFunction, modal);
        }

        /// <summary>
        /// Executes the specified user interface function.
        /// </summary>
        /// <param name="uiFunction">The UI function.</param>
        /// <param name="modal">Indication whether the UI should open modally.</param>
        /// <returns>The invoke id or null if UI could not be shown.</returns>
        public Guid ExecuteUiFunctionSync(UiFunction uiFunction, bool modal)
        {
            return ExecuteUiControlFunction(uiFunction, modal, true);
        }

        /// <summary>
        /// Executes the UI command function by using the IUI interface of the DTM.
        /// </summary>
        /// <param name="uiFunction">The UI function.</param>
        /// <returns>The post result.</returns>
        public FunctionResult ExecuteModalUiFunction(UiFunction uiFunction)
        {
            DtmUiManifest uiManifest;
            var uiFunctionInfo = GetUiFunctionInfo(uiFunction, out uiManifest);
            var uiContainer = CreateUiContainer(uiManifest, uiFunctionInfo, uiFunction);

            FunctionResult functionResult = null;
            // Modal execution waits for the UiClosed result up to the configured close-request
            // timeout. On timeout an empty FunctionResult is returned, not null.
            var functionResultEvent = new ManualResetEvent(false);
            uiContainer.UiClosed += (id, result) =>
            {
                    functionResult = result;
                    functionResultEvent.Set();
            };
            uiContainer.Initialize();
            uiContainer.Execute(true);

            var timeoutReached = !functionResultEvent.WaitOne(Settings.GetDtmCloseUiRequestTimeout());
            if (timeoutReached)
                return new FunctionResult();

            return functionResult;
        }

        /// <summary>
        /// Tries to get the user interface container by the invoke id.
        /// </summary>
        /// <param name="invokeId">The invoke id.</param>
        /// <param name="uiContainer">The user interface container.</param>
        /// <returns>True if container is found, false otherwise.</returns>
        public bool TryGetUiContainer(InvokeId invokeId, out Fdt2UiContainer uiContainer)
        {
            lock (_syncRoot)
            {
                uiContainer = _openUiFunctions.Find(it => it.InvokeId == invokeId.Id);
                return uiContainer != null;
            }
        }

        /// <summary>
        /// Determines whether the specified function is "Enabled".
        /// </summary>
        /// <param name="functionId">The function id.</param>
        /// <returns>
        /// 	<c>True</c> if the specified function is enabled; otherwise, <c>false</c>.
        /// </returns>
        public bool IsFunctionEnabled(int functionId)
        {
            var functionInfo = FunctionInfo;
            var function = functionInfo.FunctionItems.OfType<ExecutableFunction>().FirstOrDefault(f => f.FunctionId == functionId);

            // When function is missing we just assume the function is enabled!
            if (function == null)
            {
                return true;
            }

            return function.Enabled;
        }

        /// <summary>
        /// Called when the UI container is closed.
        /// </summary>
        /// <param name="uiContainer">The UI container.</param>
        public void OnUiContainerClosed(Fdt2UiContainer uiContainer)
        {
            lock (_syncRoot)
            {
                _openUiFunctions.Remove(uiContainer);
                OnDtmUiClosed(GuidConverter.GuidToString(uiContainer.InvokeId));
            }
        }

        /// <summary>
        /// Gets the communication channel by the specified id.
        /// </summary>
        /// <param name="id">The id.</param>
        /// <returns>The communication channel or null if not found.</returns>
        public ICommunicationChannel GetCommunicationChannel(string id)
        {
            // The channel lookup requires the DTM to be at least configuring.
            CheckConfiguringState();
            var channels = Dtm.Channels;
            if (channels == null)
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IChannelsNotImplemented);
                return null;
            }

            var commChannels = channels.CommunicationChannels;
            if (commChannels == null)
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.CommunicationChannelsNotAvailable);
                return null;
            }

            var commChannel = commChannels.Where(channel => channel.Key == id)
                .Select(channel => channel.Value)
                .FirstOrDefault();

            return commChannel;
        }

        /// <summary>
        /// Executes the 'Go online' functions of a DTM.
        /// </summary>
        /// <param name="connectMode">The connect mode.</param>
        /// <param name="parentNodeId">The parent node id.</param>
        public void GoOnline(ConnectMode connectMode, string parentNodeId)
        {
            _topology.SetDtmOnline(connectMode, DtmId, parentNodeId);
        }

        /// <summary>
        /// Executes the 'Go online' functions of a DTM.
        /// </summary>
        /// <param name="commContainer">The communication channel.</param>
        /// <param name="connectMode">The connect mode.</param>
        public void GoOnline(CommChannelContainer commContainer, ConnectMode connectMode)
        {
            // The channel container is owned here once passed in. If the DTM is not Running, it is
            // disposed and the request is ignored.
            if (Fdt2DtmState != Fdt2DtmState.Running)
            {
                if (commContainer != null)
                    commContainer.Dispose();
                return;
            }

            // A null container goes online without a channel proxy.
            if (commContainer == null)
            {
                StateRunningToCommunicationAllowed(null, connectMode);
                return;
            }

            var proxy = new CommunicationChannelProxy(this, commContainer);
            StateRunningToCommunicationAllowed(proxy, connectMode);
        }

        /// <summary>
        /// Executes the 'Go offline' functions of a DTM.
        /// </summary>
        /// <param name="force">Indicated whether a forced go offline is requested.</param>
        /// <param name="wait">Indicates whether to wait until the DTM has gone offline.</param>
        public void GoOffline(bool force, bool wait)
        {
            StateCommunicationAllowedToRunning(force);

            if (wait)
            {
                WaitWhileGoingOffline();
            }
        }

        /// <summary>
        /// Called when child device address has changed.
        /// </summary>
        /// <param name="childDtmSystemTag">The child DTM system tag.</param>
        /// <param name="protocolId">The protocol id.</param>
        /// <param name="changedDeviceAddresses">The changed node addresses.</param>
        /// <param name="triggerDataChangedEvent">if set to <c>true</c> [trigger data changed event].</param>
        public void OnChildAddressInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses, bool triggerDataChangedEvent)
        {
            // Child events reach the DTM only when this side holds the data lock or nobody holds
            // it. Otherwise the data is being persisted.
            if (DtmData.HoldsLock || !DtmData.IsLocked)
            {
                var childDtmEvents = Dtm.ChildDtmEvents;
                if (childDtmEvents != null)
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IChildDtmEventsAddressInfoChangedCall);
                    childDtmEvents.AddressInfoChanged(childDtmSystemTag, protocolId);
                }
            }
            else
            {
                //This means we are currently writing to the disk so we must not raise a notification!
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence034);

                //But we do want to raise a change so that we write next time that we have a chance
                if (triggerDataChangedEvent)
                {
                    DtmData.TriggerDataChangedEvent(DtmChildParameterChangedEvent, DtmId);
                }
            }
        }

        /// <summary>
        /// Called when network data info has changed.
        /// </summary>
        /// <param name="childDtmSystemTag">The child DTM system tag.</param>
        /// <param name="protocolId">The protocol id.</param>
        /// <param name="changedNetworkDataItems">The changed network data items.</param>
        public void OnChildNetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            var networkDataInfoChanged = Dtm.ChildDtmEvents;
            if (networkDataInfoChanged != null)
            {
                var stringRepresentation = string.Empty;
                // The ids are joined with ", " only for the log message. For ids "A", "B" the text
                // is "A, B"; an empty list gives an empty string.
                foreach (var idRef in changedNetworkDataItems)
                {
                    var id = idRef.Id;
                    if (string.IsNullOrEmpty(stringRepresentation))
                    {
                        stringRepresentation = id;
                    }
                    else
                    {
                        stringRepresentation = stringRepresentation + ", " + id;
                    }
                }

                stringRepresentation = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IChildDtmEventsNetworkDataInfoChangedCall, childDtmSystemTag, protocolId, stringRepresentation);
                LogEvent(LogEventTypeEnum.fdtInfo, stringRepresentation);
                networkDataInfoChanged.NetworkDataInfoChanged(childDtmSystemTag, protocolId, changedNetworkDataItems);
            }
        }

        /// <summary>
        /// Called when instance data info has changed.
        /// </summary>
        /// <param name="childDtmSystemTag">The child DTM system tag.</param>
        /// <param name="changedAccessbileData">The changed accessbile data.</param>
        public void OnChildInstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            var instanceDataInfoChanged = Dtm.ChildDtmEvents;
            if (instanceDataInfoChanged != null)
            {
                var stringRepresentation = string.Empty;
                foreach (var idRef in changedAccessbileData)
                {
                    var id = idRef.Id;
                    if (string.IsNullOrEmpty(stringRepresentation))
                    {
                        stringRepresentation = id;
                    }
                    else
                    {
                        stringRepresentation = stringRepresentation + ", " + id;
                    }
                }

                stringRepresentation = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IChildDtmEventsInstanceDataInfoChangedCall, childDtmSystemTag, stringRepresentation);
                LogEvent(LogEventTypeEnum.fdtInfo, stringRepresentation);
                instanceDataInfoChanged.InstanceDataInfoChanged(childDtmSystemTag, changedAccessbileData);
            }
        }

        /// <summary>
        /// Called when instance data value has changed.
        /// </summary>
        /// <param name="childDtmSystemTag">The child DTM system tag.</param>
        /// <param name="changedAccessbileData">The changed accessbile data.</param>
        public void OnChildInstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            var instanceDataValueChanged = Dtm.ChildDtmEvents;
            if (instanceDataValueChanged != null)
            {
                var stringRepresentation = string.Empty;
                foreach (var idRef in changedAccessbileData)
                {
                    var id = idRef.Id;
                    if (string.IsNullOrEmpty(stringRepresentation))
                    {
                        stringRepresentation = id;
                    }
                    else
                    {
                        stringRepresentation = stringRepresentation + ", " + id;
                    }
                }

                stringRepresentation = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IChildDtmEventsInstanceDataValueChangedCall, childDtmSystemTag, stringRepresentation);
                LogEvent(LogEventTypeEnum.fdtInfo, stringRepresentation);
                instanceDataValueChanged.InstanceDataValueChanged(childDtmSystemTag, changedAccessbileData);
            }
        }

        /// <summary>
        /// Called when device data info has changed.
        /// </summary>
        /// <param name="childDtmSystemTag">The child DTM system tag.</param>
        /// <param name="changedAccessbileData">The changed accessbile data.</param>
        public void OnChildDeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            var deviceDataInfoChanged = Dtm.ChildDtmEvents;
            if (deviceDataInfoChanged != null)
            {
                var stringRepresentation = string.Empty;
                foreach (var idRef in changedAccessbileData)
                {
                    var id = idRef.Id;
                    if (string.IsNullOrEmpty(stringRepresentation))
                    {
                        stringRepresentation = id;
                    }
                    else
                    {
                        stringRepresentation = stringRepresentation + ", " + id;
                    }
                }

                stringRepresentation = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IChildDtmEventsDeviceDataInfoChangedCall, childDtmSystemTag, stringRepresentation);
                LogEvent(LogEventTypeEnum.fdtInfo, stringRepresentation);
                deviceDataInfoChanged.DeviceDataInfoChanged(childDtmSystemTag, changedAccessbileData);
            }
        }

        /// <summary>
        /// Called when process data info has changed.
        /// </summary>
        /// <param name="childSystemTag">The child system tag.</param>
        /// <param name="protocolId">The protocol id.</param>
        /// <param name="changedIOSignalInfos">The changed IO signal infos.</param>
        public void OnChildProcessDataInfoChanged(Guid childSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos)
        {
            var processDataInfoChanged = Dtm.ChildDtmEvents;
            if (processDataInfoChanged != null)
            {
                var access = string.Empty;
                foreach (var idRef in changedIOSignalInfos)
                {
                    var id = idRef.Id;
                    if (string.IsNullOrEmpty(access))
                    {
                        access = id;
                    }
                    else
                    {
                        access = access + ", " + id;
                    }
                }

                access = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IChildDtmEventsProcessDataInfoChangedCall, childSystemTag, protocolId, access);
                LogEvent(LogEventTypeEnum.fdtInfo, access);
                processDataInfoChanged.ProcessDataInfoChanged(childSystemTag, protocolId, changedIOSignalInfos);
            }
        }

        /// <summary>
        /// Raises the dtm progress event.
        /// </summary>
        /// <param name="progress">Current progress in percent (a number between 0 and 100).</param>
        /// <param name="message">Progress message to be shown for the current progress.</param>
        /// <param name="show">if set to <c>true</c> [show].</param>
        public void RaiseDtmProgressEvent(int progress, string message, bool show)
        {
            Events.OnDtmProgress(this, DtmId, progress, message, show);
        }

        /// <summary>
        /// Sets the system GUI label.
        /// </summary>
        public void SetSystemGuiLabel()
        {
            var deviceName = string.Empty;
            if (string.IsNullOrEmpty(deviceName))
                deviceName = DtmTag;

            try
            {
                if (Dtm != null)
                {
                    string messageText = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IDtmSystemGuiLabelSetting, deviceName);
                    LogEvent(LogEventTypeEnum.fdtInfo, messageText);
                    Dtm.DtmSystemGuiLabel = deviceName;
                }
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId, RuntimeFrameResources.DtmExceptionSetDtmSystemGuiLabelFailed, ex);
            }
        }

        /// <summary>
        /// Gets the system gui label from environment GUI.
        /// </summary>
        /// <returns>SystemGuiLabel from the current environment or null if not available</returns>
        public string GetSystemGuiLabelFromEnvironmentGui()
        {
            // A missing environment GUI, or any exception from it, yields null.
            if (Environment != null && Environment.EnvironmentGui != null)
            {
                try
                {
                    return Environment.EnvironmentGui.GetWindowCaption(DtmId, null, false);
                }
                catch
                {
                }
            }

            return null;
        }

        /// <summary>
        /// Gets a value indicating whether is upload or download active.
        /// </summary>
        /// <value><c>true</c> if is upload or download active; otherwise, <c>false</c>.</value>
        private bool IsUploadOrDownloadActive
        {
            get
            {
                return _uploadIsRunning || _downloadIsRunning;
            }
        }

        /// <summary>
        /// Uploads DTM parameter from device to DTM.
        /// </summary>
        public void UploadParameters()
        {
            if (!SupportsUpload())
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMFunctions058);
            }

            if (IsUploadOrDownloadActive)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainer024);
                throw new InvalidOperationException(DTMContainerResources.DTMContainer024);
            }

            if (IsBusy)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainer064);
                throw new InvalidOperationException(DTMContainerResources.DTMContainer064);
            }

            // The flags are set before going online and before the Begin call, so a second upload
            // or download started meanwhile is rejected by IsUploadOrDownloadActive.
            _uploadIsRunning = true;
            _uploadCanceled = false;
            
            // Going online can throw. In that case _uploadIsRunning stays true, because the reset
            // is only in the catch below.
            EnsureDtmHasConnectionToDevice();

            var onlineOperation = Dtm.OnlineOperations;
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IOnlineOperationBeginReadDataFromDeviceCall);
                // The finished event is reset before Begin, so the completion callback, which may
                // run on another thread, cannot be set before it.
                _uploadFinishedEvent.Reset();
                OnDtmProgressOperationStarted();
                _uploadAsyncResult = onlineOperation.BeginReadDataFromDevice(ReadDataFromDeviceProgressCallback, ReadDataFromDeviceAsyncCallback, null);
            }
            catch (Exception ex)
            {
                OnDtmProgressOperationStopped();
                _uploadAsyncResult = null;
                _uploadFinishedEvent.Set();
                _uploadIsRunning = false;
                LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFailed, ex);
                throw new DTMUploadParameterException(this , DtmId, RuntimeFrameResources.ReadDataFromDeviceFailed);
            }
            // The completion callback may already have run synchronously and cleared the flags.
            // The busy state is set only if the operation is still running, so a finished
            // operation does not leave the DTM busy.
            if (IsUploadOrDownloadActive)
            {
                SetDtmBusyState(true);
            }
        }

        /// <summary>
        /// Downloads DTM parameter from DTM to device.
        /// </summary>
        public void DownloadParameters()
        {
            if (!SupportsDownload())
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMFunctions059);
            }

            if (IsUploadOrDownloadActive)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainer024);
                throw new InvalidOperationException(DTMContainerResources.DTMContainer024);
            }

            if (IsBusy)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainer064);
                throw new InvalidOperationException(DTMContainerResources.DTMContainer064);
            }

            // The same ordering as UploadParameters applies: flags first, then connect, then reset
            // the event, then Begin.
            _downloadIsRunning = true;
            _downloadCanceled = false;
            
            EnsureDtmHasConnectionToDevice();

            var onlineOperation = Dtm.OnlineOperations;
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IOnlineOperationBeginWriteDataToDeviceCall);
                _downloadFinishedEvent.Reset();
                OnDtmProgressOperationStarted();
                _downloadAsyncResult = onlineOperation.BeginWriteDataToDevice(WriteDataToDeviceProgressCallback, WriteDataToDeviceAsyncCallback, null);
            }
            catch (Exception ex)
            {
                OnDtmProgressOperationStopped();
                _downloadAsyncResult = null;
                _downloadFinishedEvent.Set();
                _downloadIsRunning = false;
                LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFailed, ex);
                throw new DTMDownloadParameterException(this, DtmId, RuntimeFrameResources.WriteDataToDeviceFailed);
            }

            // The busy state is set only if the completion callback has not already cleared the
            // running flags.
            if (IsUploadOrDownloadActive)
            {
                SetDtmBusyState(true);
            }
        }

        /// <summary>
        /// Cancels the upload or download operation of the DTM parameters.
        /// </summary>
        /// <returns>True on success, otherwise false.</returns>
        public bool CancelOperation()
        {
            // The method needs both a running flag and a pending async result. A call made after
            // Begin returned, but before the async result is stored, throws.
            if (!IsUploadOrDownloadActive || (_uploadAsyncResult == null && _downloadAsyncResult == null))
            {
                throw new InvalidOperationException(DTMContainerResources.DTMContainer023);
            }

            if (_uploadAsyncResult != null)
            {
                Dtm.OnlineOperations.CancelReadDataFromDevice(_uploadAsyncResult);
                // The canceled flag suppresses the finished event in the completion callback, so
                // listeners get no upload-finished notification for a canceled run.
                _uploadCanceled = true;
            }

            if (_downloadAsyncResult != null)
            {
                Dtm.OnlineOperations.CancelWriteDataToDevice(_downloadAsyncResult);
                _downloadCanceled = true;
            }

            return true;
        }

        /// <summary>
        /// Called when upload operation has finished asynchronously.
        /// </summary>
        /// <param name="asyncResult">The result of the asynchronous operation.</param>
        private void ReadDataFromDeviceAsyncCallback(IAsyncResult asyncResult)
        {
            bool success = false;
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IOnlineOperationEndReadDataFromDeviceCall);
                Dtm.OnlineOperations.EndReadDataFromDevice(asyncResult);
                success = true;
                LogEvent(LogEventTypeEnum.fdtInfo, "Upload DTM parameter finished.");
            }
            catch (FdtOperationCancelledException)
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IOnlineOperationEndReadDataFromDeviceCanceled);
            }
            catch (FdtOperationFailedException operationEx)
            {
                // The loop walks to the innermost exception. For example, Failed wrapping
                // Communication wrapping Aborted picks Aborted. An inner type not listed here is
                // not logged.
                Exception innerEx = operationEx.InnerException;
                while (innerEx != null)
                {
                    if (innerEx.InnerException == null)
                        break;
                    innerEx = innerEx.InnerException;
                }
                if (innerEx is FdtOperationFailedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtOperationFailedException, innerEx);
                }
                else if (innerEx is FdtDeviceTypeNotSupportedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtDeviceTypeNotSupportedException, innerEx);
                }
                else if (innerEx is FdtOperationCancelledException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtOperationCancelledException, innerEx);
                }
                else if (innerEx is FdtCommunicationErrorException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtCommunicationErrorException, innerEx);
                }
                else if (innerEx is FdtConnectRefusedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtConnectRefusedException, innerEx);
                }
                else if (innerEx is FdtInvalidUserPermissionsException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtInvalidUserPermissionsException, innerEx);
                }
                else if (innerEx is FdtLockDatasetException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtLockDatasetException, innerEx);
                }
                else if (innerEx is FdtCommitTransactionFailedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtCommitTransactionFailedException, innerEx);
                }
                else if (innerEx is FdtConnectionAbortedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtConnectionAbortedException, innerEx);
                }
                else if (innerEx is FdtInvalidReferenceException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtInvalidReferenceException, innerEx);
                }
                else if (innerEx is FdtInvalidStateException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFdtInvalidStateException, innerEx);
                }

            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.ReadDataFromDeviceFailed, ex);
            }
            finally
            {
                // The async result is cleared and progress is stopped even if End throws something
                // that is not caught here.
                _uploadAsyncResult = null;
                OnDtmProgressOperationStopped();
            }


            // The finished event is raised before the running flag is cleared, so a handler that
            // starts a new upload is still rejected.
            if (!_uploadCanceled)
                Events.OnDtmUploadFinished(this, DtmId, success);
            
            _uploadCanceled = false;
            _uploadIsRunning = false;
            SetDtmBusyState(false);
            // The null check covers a completion that arrives after Dispose has released the
            // event.
            if (_uploadFinishedEvent !=null)
                _uploadFinishedEvent.Set();
        }

        /// <summary>
        /// Read Data from Device Progress callback.
        /// </summary>
        /// <param name="progressinfo">The progressinfo.</param>
        /// <param name="asyncstate">The asyncstate.</param>
        private void ReadDataFromDeviceProgressCallback(ProgressInfo progressinfo, object asyncstate)
        {
            RaiseDtmProgressEvent(progressinfo.PercentComplete, progressinfo.Message, true);
        }

        /// <summary>
        /// Called when download operation has finished asynchronously.
        /// </summary>
        /// <param name="asyncResult">The result of the asynchronous operation.</param>
        private void WriteDataToDeviceAsyncCallback(IAsyncResult asyncResult)
        {
            bool success = false;
            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IOnlineOperationEndWriteDataToDeviceCall);
                Dtm.OnlineOperations.EndWriteDataToDevice(asyncResult);
                success = true;
                LogEvent(LogEventTypeEnum.fdtInfo, "Download DTM parameter finished.");
            }
            catch (FdtOperationCancelledException)
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IOnlineOperationEndWriteDataToDeviceCanceled);
            }
            catch (FdtOperationFailedException operationEx)
            {
                // This uses the same innermost-exception lookup as the upload callback. The write
                // path also handles configuration errors and missing write access.
                Exception innerEx = operationEx.InnerException;
                while (innerEx != null)
                {
                    if (innerEx.InnerException == null)
                        break;
                    innerEx = innerEx.InnerException;
                }
                if (innerEx is FdtOperationFailedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtOperationFailedException, innerEx);
                }
                else if (innerEx is FdtDeviceTypeNotSupportedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtDeviceTypeNotSupportedException, innerEx);
                }
                else if (innerEx is FdtOperationCancelledException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtOperationCancelledException, innerEx);
                }
                else if (innerEx is FdtCommunicationErrorException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtCommunicationErrorException, innerEx);
                }
                else if (innerEx is FdtConnectRefusedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtConnectRefusedException, innerEx);
                }
                else if (innerEx is FdtInvalidUserPermissionsException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtInvalidUserPermissionsException, innerEx);
                }
                else if (innerEx is FdtLockDatasetException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtLockDatasetException, innerEx);
                }
                else if (innerEx is FdtCommitTransactionFailedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtCommitTransactionFailedException, innerEx);
                }
                else if (innerEx is FdtConfigurationErrorException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtConfigurationErrorException, innerEx);
                }
                else if (innerEx is FdtNoWriteAccessException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtNoWriteAccessException, innerEx);
                }
                else if (innerEx is FdtConnectionAbortedException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtConnectionAbortedException, innerEx);
                }
                else if (innerEx is FdtInvalidReferenceException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtInvalidReferenceException, innerEx);
                }
                else if (innerEx is FdtInvalidStateException)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFdtInvalidStateException, innerEx);
                }
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.WriteDataToDeviceFailed, ex);
            }
            finally
            {
                _downloadAsyncResult = null;
                OnDtmProgressOperationStopped();
            }

            // A canceled download does not raise the download-finished event.
            if (!_downloadCanceled)
                Events.OnDtmDownloadFinished(this, DtmId, success);

            _downloadCanceled = false;
            _downloadIsRunning = false;
            SetDtmBusyState(false);
            // The null check covers a completion that arrives after Dispose.
            if (_downloadFinishedEvent!= null)
                _downloadFinishedEvent.Set();
        }

        /// <summary>
        /// Write Data to Device Progress callback.
        /// </summary>
        /// <param name="progressinfo">The progressinfo.</param>
        /// <param name="asyncstate">The asyncstate.</param>
        private void WriteDataToDeviceProgressCallback(ProgressInfo progressinfo, object asyncstate)
        {
            RaiseDtmProgressEvent(progressinfo.PercentComplete, progressinfo.Message, true);
        }

        /// <summary>
        /// Determines whether the dtm supports uploads.
        /// </summary>
        /// <returns>True if the dtm and the device supports uploads.</returns>
        private bool SupportsUpload()
        {
            var supportedTransfer = SupportedOnlineTransfer;
            return supportedTransfer == SupportedTransfer.Upload || supportedTransfer == SupportedTransfer.UploadDownload;
        }

        /// <summary>
        /// Determines whether the dtm supports downloads.
        /// </summary>
        /// <returns>True if the dtm and the device supports downloads.</returns>
        private bool SupportsDownload()
        {
            var supportedTransfer = SupportedOnlineTransfer;
            return supportedTransfer == SupportedTransfer.Download || supportedTransfer == SupportedTransfer.UploadDownload;
        }

        /// <summary>
        /// Scans the hardware asynchronously.
        /// </summary>
        /// <param name="callback">The callback.</param>
        public void ScanHardware(DTMScanResultHandler callback)
        {
            if (callback == null)
                throw new ArgumentNullException("callback",FrameProjectResources.DTMProxy070);

            if (!SupportsHardwareScan)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, FrameProjectResources.DTMProxy069);
            }

            // A busy DTM cannot start a scan. The busy flag is set only after BeginHardwareScan
            // succeeds.
            if(IsBusy)
                throw new DTMScanRequestException(this, DtmId, FrameProjectResources.DTMProxy071);

            try
            {
                EnsureDtmHasConnectionToDevice();

                var hardwareInformation = Dtm.HardwareInformation;
                var hardwareScanProtocol = GetHardwareScanProtocol();
                OnDtmProgressOperationStarted();
                // The caller's callback is passed as async state and recovered in
                // HardwareScanFinishedCallback.
                _hardwareScanResult = hardwareInformation.BeginHardwareScan(hardwareScanProtocol, HardwareScanProgress, HardwareScanFinishedCallback, callback);
                SetDtmBusyState(true);
            }
            catch (Exception ex)
            {
                OnDtmProgressOperationStopped();
                throw new DTMScanRequestException(this, DtmId, FrameProjectResources.DTMProxy073, ex);
            }
        }

        /// <summary>
        /// Hardware scan process function.
        /// </summary>
        /// <param name="progressInfo">Information about current progress</param>
        /// <param name="asyncState">State object</param>
        private void HardwareScanProgress(ProgressInfo progressInfo, object asyncState)
        {
            RaiseDtmProgressEvent(progressInfo.PercentComplete, progressInfo.Message, false);
        }

        /// <summary>
        /// Hardware scan finished.
        /// </summary>
        /// <param name="asyncResult"></param>
        private void HardwareScanFinishedCallback(IAsyncResult asyncResult)
        {
            Fdt2ScanResult scanResult = null;
            // Without the handler in AsyncState there is no one to report to, so the method throws
            // before touching the scan state.
            var scanResultCallback = asyncResult.AsyncState as DTMScanResultHandler;
            if (scanResultCallback == null)
                throw new ArgumentException("The asyncResult is not the expected one.", "asyncResult");

            try
            {
                DeviceScanInfo deviceScanInfo = Dtm.HardwareInformation.EndHardwareScan(asyncResult);
                scanResult = new Fdt2ScanResult(new FdtList<DeviceScanInfo>(deviceScanInfo), ScanResult.resultStateEnum.final);
            }
            catch (Exception ex)
            {
                scanResult = new Fdt2ScanResult(ex);
            }
            finally
            {
                // The callback always gets a result: the device scan info on success, or the
                // exception on failure. It runs before _hardwareScanResult is cleared, so
                // IsScanningForHardware is still true inside the callback.
                scanResultCallback(this, DtmId, scanResult);
                _hardwareScanResult = null;
                SetDtmBusyState(false);
                OnDtmProgressOperationStopped();
            }
        }

        /// <summary>
        /// Gets the hardware scan protocol id.
        /// </summary>
        /// <returns>The hardware scan protocol id</returns>
        private Guid GetHardwareScanProtocol()
        {
            // Only the first active protocol is used. With no active protocol, Guid.Empty is
            // passed to the DTM.
            IEnumerable<BusCategory> busCategories = base.ActiveProtocols;
            if (busCategories != null)
            {
                BusCategory busCategory = busCategories.FirstOrDefault();
                if (busCategory != null)
                {
                    return busCategory.ProtocolId;
                }
            }
            return Guid.Empty;
        }

        /// <summary>
        /// Aborts the hardware scan.
        /// </summary>
        public bool CancelScanHardware()
        {
            if (!SupportsHardwareScan)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, FrameProjectResources.DTMProxy071);
            }

            // Cancelling needs a scan in progress; the scan result is cleared only in the finished
            // callback.
            if (_hardwareScanResult == null)
            {
                throw new InvalidOperationException(FrameProjectResources.DTMProxy072);
            }

            try
            {
                Dtm.HardwareInformation.CancelHardwareScan(_hardwareScanResult);
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId, "Cancel scan hardware failed.", ex);
            }
            return true;
        }

        /// <summary>
        /// Called when <see cref="DTMContainerBase.FDTState" /> has changed.
        /// </summary>
        /// <param name="dtmState">State of the DTM.</param>
        /// <param name="onlineState">State of the online.</param>
        protected override void OnStateChanged(Fdt2DtmState dtmState, OnlineState onlineState)
        {
            // All four events are driven only from here. Each wait helper blocks until its event
            // is set by a later state transition.
            base.OnStateChanged(dtmState, onlineState);
            switch (dtmState)
            {
                // The event pattern per state is: starting is reset from Created through
                // Configuring; configuring is set from Configuring through StoppingCommunication;
                // goingOffline is reset only in StoppingCommunication; shuttingDown is reset only
                // in Releasing.
                case Fdt2DtmState.Initial:
                    _internalState = Fdt2DtmContainerState.Initial;
                    _shuttingDownEvent.Set();
                    _startingEvent.Set();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Reset();
                    break;
                case Fdt2DtmState.Created:
                    _internalState = Fdt2DtmContainerState.Starting;
                    _shuttingDownEvent.Set();
                    _startingEvent.Reset();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Reset();
                    break;
                case Fdt2DtmState.Initialized:
                    _internalState = Fdt2DtmContainerState.Starting;
                    _shuttingDownEvent.Set();
                    _startingEvent.Reset();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Reset();
                    break;
                // Configuring already sets _configuringEvent. This releases WaitForStarted(true)
                // before the DTM reaches Running, which lets a child obtain its parent while the
                // parent is still starting.
                case Fdt2DtmState.Configuring:
                    _internalState = Fdt2DtmContainerState.Starting;
                    _shuttingDownEvent.Set();
                    _startingEvent.Reset();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Set();
                    break;
                case Fdt2DtmState.Running:
                    _internalState = Fdt2DtmContainerState.Started;
                    _shuttingDownEvent.Set();
                    _startingEvent.Set();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Set();
                    break;
                case Fdt2DtmState.CommunicationAllowed:
                    _internalState = Fdt2DtmContainerState.CommunicationEnabled;
                    _shuttingDownEvent.Set();
                    _startingEvent.Set();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Set();
                    break;
                case Fdt2DtmState.StoppingCommunication:
                    _internalState = Fdt2DtmContainerState.GoingOffline;
                    _shuttingDownEvent.Set();
                    _startingEvent.Set();
                    _goingOfflineEvent.Reset();
                    _configuringEvent.Set();
                    break;
                // Releasing must set the starting event. Otherwise a thread in WaitWhileStarting
                // would block across shutdown.
                case Fdt2DtmState.Releasing:
                    //When releasing we need to Reset the releasing event, but not the starting event
                    _internalState = Fdt2DtmContainerState.ShuttingDown;
                    _shuttingDownEvent.Reset();
                    _startingEvent.Set();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Reset();
                    break;
                case Fdt2DtmState.Released:
                    _internalState = Fdt2DtmContainerState.Final;
                    _shuttingDownEvent.Set();
                    _startingEvent.Set();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Reset();
                    break;
                case Fdt2DtmState.Final:
                    _internalState = Fdt2DtmContainerState.Final;
                    _shuttingDownEvent.Set();
                    _startingEvent.Set();
                    _goingOfflineEvent.Set();
                    _configuringEvent.Reset();
                    break;
            }
        }

        /// <summary>
        /// This function is called by the <see cref="IPortCommunication" /> interface of the DTM.
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="protocolId">The protocol id.</param>
        /// <param name="changedDeviceAddresses">The changed device addresses.</param>
        protected override void OnNetworkDataAddressInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses)
        {
            var messageText = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.INetworkDataGetAddressInfoCall, protocolId);
            LogEvent(LogEventTypeEnum.fdtInfo, messageText);
            // The address info is read from the DTM and cached in DtmData before the parent is
            // notified, so the parent job sees the new address.
            AddressInfo addressInfo = Dtm.NetworkData.GetAddressInfo(protocolId);
            //Update the local cache
            DtmData.SetFdt2BusAddress(protocolId, addressInfo);
            // Parent notification goes through the event dispatcher as a job, not as a direct
            // call. Running callback jobs are what CanBeDisposed and WaitForAllJobsDone check.
            _eventDispatcher.AddInformParentDeviceAddressesChangedJob(dtmSystemTag, protocolId, changedDeviceAddresses);

            //Inform any UIs that we have properly changed
            Events.OnDtmChanged(this, DtmId);
            Events.OnDtmParameterChanged(this, DtmId);
        }

        /// <summary>
        /// Called when network [data info has changed].
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="protocolId">The protocol id.</param>
        /// <param name="changedNetworkDataItems">The changed network data items.</param>
        protected override void OnNetworkDataInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            _eventDispatcher.AddInformParentNetworkDataItemsChangedJob(dtmSystemTag, protocolId, changedNetworkDataItems);

            //Inform any UIs that we have properly changed
            Events.OnDtmParameterChanged(this, DtmId);
        }

        /// <summary>
        /// Called when device data info has changed.
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="changedAccessbiledata">The changed accessbiledata.</param>
        protected override void OnDeviceDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbiledata)
        {
            _eventDispatcher.AddInformParentDeviceDataInfoChangedJob(dtmSystemTag, changedAccessbiledata);

            //Inform any UIs that we have properly changed
            Events.OnDtmParameterChanged(this, DtmId);
        }

        /// <summary>
        /// Called when instance data value has changed.
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="changedAccessbileData">The changed accessbile data.</param>
        protected override void OnInstanceDataValueChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            _eventDispatcher.AddInformParentInstanceDataValueChangedJob(dtmSystemTag, changedAccessbileData);

            //Inform any UIs that we have properly changed
            Events.OnDtmParameterChanged(this, DtmId);
        }

        /// <summary>
        /// Called when instance data info has changed.
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="changedAccessbileData">The changed accessbile data.</param>
        protected override void OnInstanceDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            _eventDispatcher.AddInformParentInstanceDataInfoChangedJob(dtmSystemTag, changedAccessbileData);

            //Inform any UIs that we have properly changed
            Events.OnDtmParameterChanged(this, DtmId);
        }

        /// <summary>
        /// Called when process data info has changed.
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="protocolId"></param>
        /// <param name="changedIoSignalInfos">The changed io signal infos.</param>
        protected override void OnProcessDataChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedIoSignalInfos)
        {
            _eventDispatcher.AddInformParentProcessDataInfoChangedJob(dtmSystemTag, protocolId, changedIoSignalInfos);

            //Inform any UIs that we have properly changed
            Events.OnDtmParameterChanged(this, DtmId);
        }

        /// <summary>
        /// Called when [functions changed].
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="functions">The functions.</param>
        protected override void OnFunctionsChanged(Guid dtmSystemTag, FunctionInfo functions)
        {
            //Cache the new function info
            _functionInfo = functions;

            //Inform any UIs that we have properly changed
            Events.OnDtmFunctionChanged(this, DtmId);
        }

        /// <summary>
        /// This function is called by the <see cref="IChannels" /> interface of the DTM.
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="communicationChannelInfo">The communication channel info.</param>
        protected override void OnChannelsChanged(Guid dtmSystemTag, CommunicationChannelInfo communicationChannelInfo)
        {
            // The channel cache is rebuilt under the same lock as the CommChannelInfos getter, so
            // readers never see a half-built list.
            lock (_UpdateCommChannelInfosObject)
            {
                _cachedCommChannelInfos = GetCommChannelInfos();
            }
        }

        /// <summary>
        /// Called when an FDT 1.2.x DTM instance is needed for this FDT 2.0 DTM.
        /// </summary>
        /// <returns>The FDT 1.2.x DTM instance</returns>
        protected override Ralronex.Fdt100.IDtm GetFdt12XDtm()
        {
            // The interop DTM is created lazily with the parent channel protocols. These may be
            // null when the topology has none or the lookup throws.
            if (_fdt12xInteropDtm == null)
            {
                var channelProtocolIds = GetParentChannelProtocols();
                CreateInteropDtm(channelProtocolIds);
            }

            //safety for unexpected behaivor
            if (_fdt12xInteropDtm == null)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionInteropDtmCouldNotBeCreated);
            }

            return _fdt12xInteropDtm;
        }

        /// <summary>
        /// Called when we should register for event pooling
        /// </summary>
        /// <param name="dtmData">The DTM data that we should register the event for</param>
        protected override void RegisterForDtmDataEvents(IDtmData dtmData)
        {
        }

        /// <summary>
        /// Called when we should register for event pooling
        /// </summary>
        protected override void UnregisterFromDtmDataEvents()
        {

        }

        /// <summary>
        /// Sets the DTM's XML parameter tag.
        /// </summary>
        /// <param name="newTag">The new tag.</param>
        /// <param name="informDtm">if set to <c>true</c> inform the DTM about the changes.</param>
        protected void SetDtmTag(string newTag, bool informDtm)
        {
            // The tag is stored before the DTM is informed, so DtmTag already returns the new
            // value inside SetSystemGuiLabel.
            DtmData.XmlParameterTag = newTag;

            try
            {
                if (informDtm)
                {
                    // This is optional for the DTM so we don't care about any exception thrown.
                    SetSystemGuiLabel();
                    DtmData.TriggerDataChangedEvent("DTMTAG_Changed", newTag);
                }
            }
            catch (DTMException)
            {
                throw;
            }
            catch (Exception ex)
            {
                string msg = DTMContainerResources.DTMContainerBase055 + DTMContainerResources.BlankString + ex.Message;
                LogEvent(LogEventTypeEnum.warning, msg);
            }
            finally
            {
                // The changed event is raised whether or not the DTM was informed or failed.
                RaiseDtmDataChangedEvent();
            }
        }

        /// <summary>
        /// Raises the DTM data changed event.
        /// </summary>
        protected void RaiseDtmDataChangedEvent()
        {
            Events.OnDtmChanged(this, DtmId);
        }

        /// <summary>
        /// Gets the report item by identifier.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="reportId">The report identifier.</param>
        /// <returns>The report item or null if not found.</returns>
        private static ExecutableReport GetReportItemById(IEnumerable<ReportItem> items, int reportId)
        {
            // This searches report groups depth-first and returns the first executable report with
            // a matching id. Item types other than the two handled here throw.
            foreach (var item in items)
            {
                if (item is ExecutableReport)
                {
                    var executableReport = item as ExecutableReport;
                    if (executableReport.ReportId != reportId)
                    {
                        continue;
                    }

                    return executableReport;
                }

                if (item is ReportGroup)
                {
                    var result = GetReportItemById((item as ReportGroup).ReportItems, reportId);
                    if (result == null)
                    {
                        continue;
                    }

                    return result;
                }

                throw new NotImplementedException("Not supported derived class of ReportItem.");
            }

            return null;
        }

        /// <summary>
        /// Gets the communication channel items.
        /// </summary>
        /// <param name="channelItems">The channel items.</param>
        /// <param name="commInfos">The comm infos.</param>
        /// <param name="commChannels">The communication channels.</param>
        private void GetCommunicationChannelItems(IEnumerable<ChannelItem> channelItems, ICollection<CommChannelInfo> commInfos, IDictionary<string, ICommunicationChannel> commChannels)
        {
            if (channelItems == null)
            {
                return;
            }

            foreach (var channelItem in channelItems)
            {
                var commChannelItem = channelItem as CommunicationChannelItem;
                if (commChannelItem != null)
                {
                    ICommunicationChannel commChannel;
                    var id = commChannelItem.Id;

                    // A channel item without a matching ICommunicationChannel instance is skipped
                    // with a warning. The result can therefore have fewer entries than the DTM
                    // reports.
                    if (commChannels.TryGetValue(id, out commChannel))
                    {
                        commInfos.Add(new CommChannelInfo(commChannelItem, commChannel.SupportedProtocols));
                    }
                    else
                    {
                        LogEvent(LogEventTypeEnum.warning, "Could not find an instance of ICommunicationChannel for the channel id {0}.", id);
                    }
                }
                else
                {
                    // Module channel groups are flattened recursively, so the result holds only
                    // communication channel items.
                    var moduleChannel = channelItem as ModuleChannelGroup;
                    if (moduleChannel != null)
                    {
                        GetCommunicationChannelItems(moduleChannel.ChannelItems, commInfos, commChannels);
                    }
                }
            }
        }

        /// <summary>
        /// Needed if the project is loaded without checking if the actual dtm version is installed.
        /// </summary>
        private void UpdateDtmRef()
        {
            // When the type info already refers to an installed DTM, the catalog is not consulted.
            var typeProvider = (Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo;
            if (typeProvider.DtmRef != null)
            {
                return;
            }

            var provider = _dtmList.GetTypeInfoProviderFromCatalog(typeProvider.Fdt2TypeInfo);
            if (provider != null)
            {
                DtmData.RefreshFdt2TypeInfoFromDtmCatalog(provider);
            }
        }

        /// <summary>
        /// Shuts down the DTM - which forces all GUI's to close and forces the DTM offline.
        /// </summary>
        /// <param name="force">Enforce closing of all GUI's.</param>
        private bool ShutdownDtm(bool force)
        {
            // Shutdown is refused while communication is allowed or being stopped. The DTM must be
            // taken offline first; DisposeRequest does this before it gets here.
            if (Fdt2DtmState == Fdt2DtmState.CommunicationAllowed || Fdt2DtmState == Fdt2DtmState.StoppingCommunication)
            {
                throw new DTMException(this, DtmId, RuntimeFrameResources.DtmExceptionDtmStillInStateCommunictaionSet);
            }

            // The lifetime manager can veto the release; false is then returned without any state
            // change.
            if (!_lifeTimeCallback.OnContainerReleasing(this))
                return false;

            // An active DTM is not released, and the lifetime manager is told that the release did
            // not happen.
            if (IsActive)
            {
                _lifeTimeCallback.OnContainerReleased(this, false);
                return false;
            }

            try
            {
                // Wait while going offline
                WaitWhileGoingOffline();

                // Wait until Start is finished
                WaitWhileStarting();

                StateXxxToReleasing();

                // Wait until DTM ist disposed
                WaitWhileShuttingDown();
                return true;
            }
            catch (Exception)
            {
                // shouldn't be hit by the FrameCallback here, telling life time container that we could not release the DTM
                _lifeTimeCallback.OnContainerReleased(this, false);
                throw;
            }
        }

        /// <summary>
        /// Gets the comm channel infos.
        /// </summary>
        /// <returns>Results of the request</returns>
        private FdtList<CommChannelInfo> GetCommChannelInfos()
        {
            LogEvent(LogEventTypeEnum.info, FrameProjectResources.DTMProxy042);
            var commInfos = new FdtList<CommChannelInfo>();
            try
            {
                var channels = Dtm.Channels;
                if (channels != null)
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IChannelsChannelInfosCall);
                    var commInfo = channels.CommunicationChannelInfos;
                    // Channel infos are collected only when the DTM exposes channels and reports
                    // at least one item; otherwise an empty list is returned.
                    if (commInfo?.ChannelItems != null && commInfo.ChannelItems.Count > 0)
                    {
                        GetCommunicationChannelItems(commInfo.ChannelItems, commInfos, Utility.GetDictionary(channels.CommunicationChannels));
                    }
                }
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId, "Retrieving Communication Channel information from DTM failed.", ex);
            }

            return commInfos;
        }

        /// <summary>
        /// Gets the comm channel proxies.
        /// </summary>
        /// <returns></returns>
        private ICommChannelProxyList GetCommChannelProxies()
        {
            var commChannelProxies = new Fdt1Runtime.Project.CommChannelProxyCollection();
            // The proxies are built from a fresh query, not from the cached CommChannelInfos.
            var commInfos = GetCommChannelInfos();
            foreach (var info in commInfos)
            {
                commChannelProxies.Add(info.Id, new Fdt2CommChannelProxy(this, info));
            }

            var traceMsg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.CreatedCommunicationChannelProxyAndNumberOfFoundChannels, commChannelProxies.Count());
            LogEvent(LogEventTypeEnum.info, traceMsg);
            return commChannelProxies;
        }

        /// <summary>
        /// Gets the function info.
        /// </summary>
        /// <returns>Function info of this DTM</returns>
        private FunctionInfo GetFunctionInfo(bool useCache)
        {
            // Function info is cached until OnFunctionsChanged replaces it. With useCache false
            // the DTM is queried again and the cache is refreshed.
            if (useCache && _functionInfo != null)
            {
                return _functionInfo;
            }

            var functions = Dtm.Functions;
            if (functions == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, RuntimeFrameResources.IFunctionNotSupported);
            }

            LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.GetIFunctionFunctionInfoInformation);
            _functionInfo = functions.FunctionInfo;
            return _functionInfo;
        }

        /// <summary>
        /// Ensures the Dtm has a connection to the device by going online
        /// </summary>
        private void EnsureDtmHasConnectionToDevice()
        {
            // Going online with an empty parent node id is the implicit connect used before
            // upload, download and scan.
            if (!IsOnline)
            {
                GoOnline(ConnectMode.Connect, string.Empty);
            }
        }

        /// <summary>
        /// Gets the information about the available reports.
        /// </summary>
        /// <returns>A list of all available reports.</returns>
        private ReportInfo GetAvailableReports()
        {
            IReporting reporting;
            try
            {
                reporting = Dtm.Reporting;
            }
            catch (Exception ex)
            {
                var msg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IDtmReportingExceptionMessage, ex.GetType().Name, ex.Message);
                LogEvent(LogEventTypeEnum.error, msg);
                reporting = null;
            }

            if (reporting == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, RuntimeFrameResources.IReportingNotSupported);
            }

            // The Reporting interface is checked on every call, before the cache is used, so a DTM
            // without reporting always throws even after a cached read.
            if (_availableReports != null)
            {
                return _availableReports;
            }


            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, RuntimeFrameResources.IReportingAvailableReportsCall);
                _availableReports = reporting.Reports;
            }
            catch (Exception ex)
            {
                var msg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IReportingAvailableReportsExceptionMessage, ex.GetType().Name, ex.Message);
                LogEvent(LogEventTypeEnum.error, msg);
            }

            return _availableReports;
        }

        /// <summary>
        /// Gets the supported online transfer.
        /// </summary>
        /// <returns>Gets information about the online transfer operations that are available</returns>
        private SupportedTransfer GetSupportedOnlineTransfer()
        {
            // Transfers are reported only while communication is enabled. Offline, or when the DTM
            // throws, the result is Unsupported, so SupportsUpload and SupportsDownload return
            // false.
            if (_internalState != Fdt2DtmContainerState.CommunicationEnabled)
            {
                return SupportedTransfer.Unsupported;
            }

            try
            {
                var onlineOperation = Dtm.OnlineOperations;
                return onlineOperation != null ? onlineOperation.SupportedTransfers : SupportedTransfer.Unsupported;
            }
            catch
            {
                // We might ignore exceptions about availability but we should not disturb the Dtm really with searching for an error case!
                return SupportedTransfer.Unsupported;
            }
        }

        /// <summary>
        /// Executes the UI command function by using the IUI interface of the DTM.
        /// </summary>
        /// <param name="uiFunction">The UI function.</param>
        /// <param name="modal">Indication whether the UI should open modally.</param>
        /// <param name="sync">Should execute function be called immediately or later</param>
        /// <returns>The invoke id or null if UI could not be shown, or set to Guid.empty if it will be asynchronously.</returns>
        private Guid ExecuteUiControlFunction(UiFunction uiFunction, bool? modal = null, bool sync = false)
        {
            // For a disabled function with an open control UI, that UI is focused and its invoke
            // id returned instead of opening a second one.
            if (!IsFunctionEnabled(uiFunction.FunctionId))
            {
                var uiContainer = _openUiFunctions.FirstOrDefault(it => it.Function.FunctionId == uiFunction.FunctionId) as Fdt2ControlUiContainer;
                if (uiContainer != null)
                {
                    uiContainer.RequestFocus();
                    return uiContainer.InvokeId;
                }
            }

            DtmUiManifest uiManifest;
            var uiFunctionInfo = GetUiFunctionInfo(uiFunction, out uiManifest);
            var uiContainerIntance = CreateUiContainer(uiManifest, uiFunctionInfo, uiFunction);
            // Modal or sync calls initialize and execute on the calling thread. Otherwise both run
            // asynchronously, and the container is disposed only if starting the async work
            // throws.
            if (sync || (modal.HasValue && modal.Value))
            {
                uiContainerIntance.Initialize();
                uiContainerIntance.Execute(modal);
            }
            else
            {
                try
                {
                    uiContainerIntance.AsyncInitializeAndExecute(modal);
                }
                catch (Exception)
                {
                    uiContainerIntance.Dispose();
                    throw;
                }
            }

            return uiContainerIntance.InvokeId;
        }

        /// <summary>
        /// Executes the command function.
        /// </summary>
        /// <param name="commandFunctionExecutor">The command function executor.</param>
        /// <param name="functionId">The function id.</param>
        /// <param name="functionArguments">The function arguments.</param>
        private void ExecuteCommandFunction(ICommandFunction commandFunctionExecutor, int functionId, FdtList<FunctionArgument> functionArguments)
        {
            var executeFunctionJob = new Fdt2ExecuteFunctionJob(commandFunctionExecutor, functionId, functionArguments, this);
            // Busy is set before the job starts and cleared only in HandleCommandFunctionFinished,
            // so DisposeRequest, upload, download and scan are refused while a command function
            // runs.
            SetDtmBusyState(true);
            executeFunctionJob.BeginExecute(HandleCommandFunctionFinished);
        }

        /// <summary>
        /// Handles the progress event while asynchronous report generation.
        /// </summary>
        /// <param name="progressInfo">The progress info.</param>
        /// <param name="asyncState">State of the async.</param>
        private void GetReportProgressCallback(ProgressInfo progressInfo, object asyncState)
        {
            RaiseDtmProgressEvent(progressInfo.PercentComplete, progressInfo.Message, false);
        }

        /// <summary>
        /// Handles the completed event while asynchronous report generation.
        /// </summary>
        /// <param name="ar">The ar.</param>
        private void GetReportFinishedCalback(IAsyncResult ar)
        {
            OnDtmProgressOperationStopped();
        }

        /// <summary>
        /// Handles the command function finished event.
        /// </summary>
        /// <param name="functionId">The function id.</param>
        /// <param name="succeed">if set to <c>true</c> [succeed].</param>
        /// <param name="result">The result.</param>
        private void HandleCommandFunctionFinished(int functionId, bool succeed, FunctionResult result)
        {
            SetDtmBusyState(false);
            // The finished event carries the system tag and the function id as invariant strings.
            Events.OnDtmFunctionFinished(this, GuidConverter.GuidToString(SystemTag), functionId.ToString(CultureInfo.InvariantCulture), succeed, result);
        }

        /// <summary>
        /// Creates the UI container.
        /// </summary>
        /// <param name="uiManifest">The UI manifest.</param>
        /// <param name="uiFunctionInfo">The UI function info.</param>
        /// <param name="uiFunction">The UI function.</param>
        /// <returns>New instance of user interface container</returns>
        private Fdt2UiContainer CreateUiContainer(DtmUiManifest uiManifest, UiFunctionInfo uiFunctionInfo, UiFunction uiFunction)
        {
            var uiContainer = Fdt2UiContainerFactory.CreateUiContainer(this, this, Environment.EnvironmentGui, uiManifest, uiFunctionInfo, uiFunction);

            // The UI is registered under the lock before it runs. HasOpenGui and CanBeDisposed
            // therefore count a UI from the moment it is created.
            lock (_syncRoot)
            {
                OnDtmUiOpening(GuidConverter.GuidToString(uiContainer.InvokeId));
                _openUiFunctions.Add(uiContainer);
            }

            return uiContainer;
        }

        /// <summary>
        /// Gets the UI function info.
        /// </summary>
        /// <param name="uiFunction">The UI function.</param>
        /// <param name="uiManifest">The UI manifest.</param>
        /// <returns></returns>
        private UiFunctionInfo GetUiFunctionInfo(UiFunction uiFunction, out DtmUiManifest uiManifest)
        {
            UiFunctionInfo fdt2UiFunctionInfo = null;
            uiManifest = null;
            var typeInfo = (Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo;
            if (typeInfo.DtmUiManifests != null)
            {
                foreach (var uiManifestTemp in typeInfo.DtmUiManifests)
                {
                    foreach (var fOut in uiManifestTemp.UiFunctionInfos)
                    {
                        if (fOut.FunctionId != uiFunction.FunctionId)
                        {
                            continue;
                        }

                        fdt2UiFunctionInfo = fOut;
                        break;
                    }

                    if (fdt2UiFunctionInfo == null)
                    {
                        continue;
                    }

                    uiManifest = uiManifestTemp;
                    break;
                }
            }

            if (uiManifest == null)
            {
                var msg = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmFunctionNotSupportedExceptionUiManifestNotFoundForSpecifiedUiFunction, uiFunction.FunctionId);
                throw new DTMFunctionNotSupportedException(this, DtmId, msg);
            }

            return fdt2UiFunctionInfo;
        }

        /// <summary>
        /// Waits for configuring state.
        /// </summary>
        private void WaitForConfiguringState()
        {
            WaitForSignal(_configuringEvent);
        }

        /// <summary>
        /// Waits while starting.
        /// </summary>
        /// <returns></returns>
        private Fdt2DtmContainerState WaitWhileStarting()
        {
            WaitForSignal(_startingEvent);
            return _internalState;
        }

        /// <summary>
        /// Waits while shutting down.
        /// </summary>
        /// <returns></returns>
        private Fdt2DtmContainerState WaitWhileShuttingDown()
        {
            WaitForSignal(_shuttingDownEvent);
            return _internalState;
        }

        /// <summary>
        /// Waits while going offline.
        /// </summary>
        private void WaitWhileGoingOffline()
        {
            WaitForSignal(_goingOfflineEvent);
        }

        /// <summary>
        /// Waits for signal handling
        /// </summary>
        /// <param name="waitHandle"></param>
        private void WaitForSignal(WaitHandle waitHandle)
        {
            var hasAccess = false;
            var synContext = IocContainer.Resolve<ISynchronizationContext>();
            if (synContext != null)
            {
                hasAccess = synContext.HasAccess;
            }

            // When the caller holds the frame's synchronization context, a plain blocking wait
            // could deadlock, because the work that sets the handle may need that same thread. The
            // handle is therefore polled while Windows messages are pumped.
            if (hasAccess)
            {
                // Hooking up any WPF application messages
                WpfWindowMessageHook wpfMessageHook = null;
                MyMessageFilter windowsMessageFilter = null;
                if (System.Windows.Forms.Application.MessageLoop)
                {
                    windowsMessageFilter = new MyMessageFilter();
                    System.Windows.Forms.Application.AddMessageFilter(windowsMessageFilter);
                }

                if (Utility.IsWpfApplication)
                {
                    var dispatcher = System.Windows.Application.Current.Dispatcher;
                    // The hook must be created on the WPF dispatcher thread, so the call is
                    // marshalled when this thread has no access.
                    if (!dispatcher.CheckAccess())
                    {
                        wpfMessageHook = (WpfWindowMessageHook)dispatcher.Invoke((Func<WpfWindowMessageHook>)CreateWpfWindowMessageHook);
                    }
                    else
                    {
                        wpfMessageHook = CreateWpfWindowMessageHook();
                    }
                }

                // During this time we might need to continue execution of some WPF or windows forms code
                var hasGoneOffline = false;

                // We are in the context, we need to let windows work
                hasGoneOffline = waitHandle.WaitOne(200, false);

                // This loop has no timeout: it ends only when the handle is signalled.
                while (!hasGoneOffline)
                {
                    Utility.HandleWindowsMessages();
                    hasGoneOffline = waitHandle.WaitOne(100, false);
                }

                // Remove windows filter if any used
                if (windowsMessageFilter != null)
                {
                    System.Windows.Forms.Application.RemoveMessageFilter(windowsMessageFilter);
                }

                // Remove WPF filter if any used
                if (wpfMessageHook != null)
                {
                    wpfMessageHook.UsingFilter = false;
                }
            }
            else
            {
                // Nothing special to do, just wait since we are not in the frame context
                waitHandle.WaitOne();
            }
        }

        /// <summary>
        /// Wait until all InCalls finished
        /// </summary>
        /// <returns>True if DTM got to ready for release state</returns>
        private bool WaitForAllJobsDone()
        {
            // The budget comes from configuration and defaults to 5000 ms. With 50 ms steps that
            // is at most 100 polls. The result is true only if the dispatcher reports no running
            // callback job for this SystemTag before the budget runs out.
            var waitEvent = new DynamicWaitEvent(true, false);
            var shutdownTimeoutMilliSecs = Settings.GetSetting("configuration/appSettings/timeouts/add[@key = \"DTMShutdownTimeout\"]", 5000);
            const int waitTimeMs = 50;

            var jobsFinished = false;

            do
            {
                if(!_eventDispatcher.HasRunningCallbackJob(SystemTag))
                {
                    jobsFinished = true;
                    break;
                }
                waitEvent.Wait(waitTimeMs);
                // The elapsed time is counted in fixed steps, not measured, so time spent in
                // HasRunningCallbackJob is not counted against the budget.
                shutdownTimeoutMilliSecs -= waitTimeMs;
            }
            while (shutdownTimeoutMilliSecs > 0);

            return jobsFinished;
        }
        
        private class MyMessageFilter : System.Windows.Forms.IMessageFilter
        {
            #region IMessageFilter Members
            public bool PreFilterMessage(ref System.Windows.Forms.Message message)
            {
                // Returning true swallows keyboard, mouse and non-client mouse messages while the
                // wait pumps messages. Other messages, such as paint and timer messages, still
                // run, but user input cannot re-enter the frame during the wait.
                bool handled = (message.Msg >= 0x100 && message.Msg <= 0x108) // WM_KEYFIRST and WM_KEYLAST
                    || (message.Msg >= 0x200 && message.Msg <= 0x20a) // WM_MOUSEFIRST and WM_MOUSELAST
                    || (message.Msg >= 0xa1 && message.Msg <= 0xa9); // WM_NCMOUSEFIRST and WM_NCMOUSELAST
                return handled;
            }
            #endregion
        }

        /// <summary>
        /// Creates the WPF window message hook.
        /// </summary>
        /// <returns>WPF message hook</returns>
        private static WpfWindowMessageHook CreateWpfWindowMessageHook()
        {
            WpfWindowMessageHook wpfMessageHook = null;
            if (System.Windows.Application.Current.MainWindow != null)
            {
                wpfMessageHook = new WpfWindowMessageHook(System.Windows.Application.Current.MainWindow)
                {
                    UsingFilter = true
                };
            }

            return wpfMessageHook;
        }

        /// <summary>
        /// Determines whether instance data is null or empty.
        /// </summary>
        /// <param name="dtmData">The DTM data.</param>
        /// <returns>
        /// 	<c>true</c> if instance data is null or empty; otherwise, <c>false</c>.
        /// </returns>
        private bool IsInstanceDataNullOrEmpty(IDtmData dtmData)
        {
            return dtmData == null ||
                   dtmData.PersistentData == null ||
                   dtmData.PersistentData.InstanceData == null ||
                   !dtmData.PersistentData.InstanceData.Any();
        }

        /// <summary>
        /// Gets the parent channel protocols.
        /// </summary>
        /// <returns>The parent channel protocol Ids</returns>
        private IEnumerable<Guid> GetParentChannelProtocols()
        {
            try
            {
                var parentProtocols = _topology.GetParentChannelProtocols(DtmId, null);
                if (parentProtocols != null && parentProtocols.Any())
                {
                    return parentProtocols.Select(it => it.ProtocolId);
                }
            }
            catch (Exception)
            {
                // ignored 
            }

            return null;
        }
    }
}
