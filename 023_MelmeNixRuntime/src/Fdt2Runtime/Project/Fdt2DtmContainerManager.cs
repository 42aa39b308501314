/*
 * Keeps track of the FDT2 DTM containers of a frame project, and starts, loads, finds and shuts
 * them down through a lifetime manager. That lifetime manager is given this object as both its
 * environment and its container factory, so each start calls back into CreateDtmContainer. Callers
 * receive DtmContainerHolder objects and must dispose them when done; the LoadDtmAndExecute and
 * TryGetDtmAndExecute helpers do this with using blocks. Before new DTMs start, unused ones are
 * trimmed against a configured running limit. That trim is deferred while the project's lifetime
 * controller forbids collection, and is retried when memory optimization is switched on.
 * DisposeRequest tears down every DTM with progress events, then stops the callback queue and the
 * event dispatcher.
 */
using Fdt.Exceptions;
using Fdt.Frame;
using Fdt.Transformers;
using MelmeNix.Runtime;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.ComponentImplementation.Project.Actions;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Fdt2Runtime.Frame;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using MelmeNix.Runtime.FdtInterop;
using FdtExceptions = Fdt.Exceptions;
using RuntimeFrameResources = MelmeNix.Runtime.Resources.FrameProjectResources;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;


namespace MelmeNix.Runtime.Fdt2Runtime.Project
{
    internal class Fdt2DtmContainerManager : BaseAspects, IFdt2DtmContainerEnvironment, IDtmContainerFactory
    {
        readonly FrameProject _frameProject;
        readonly IEnvironment _environment;
        readonly IDtmLifeTimeManager _lifetimeManager;
        /// <summary>
        /// Not readonly because Dispose stops this queue and sets it to null.
        /// </summary>
        CallbackQueue _callbackQueue;
        /// <summary>
        /// Created on first read of EventDispatcher and set to null again by Dispose.
        /// </summary>
        EventDispatcher _eventDispatcher;
        /// <summary>
        /// Number of running containers above which DisposeUnusedDtms trims even when the caller
        /// did not ask to dispose all unused DTMs.
        /// </summary>
        readonly int _runningDtmLimit;
        /// <summary>
        /// Guards DisposeRequest so that a second caller returns at once instead of tearing down
        /// twice.
        /// </summary>
        readonly InterlockedFlag _isDisposing;
        /// <summary>
        /// Guards DisposeUnusedDtms so that overlapping trims do not run the dispose job at the
        /// same time.
        /// </summary>
        readonly InterlockedFlag _isDisposingUnusedDtms;
        /// <summary>
        /// Set when a trim was skipped because the lifetime controller could not collect;
        /// HandleMemoryOptimizationSettingChanged checks it to run the skipped trim later.
        /// </summary>
        bool _disposeUnusedDtmsRequested;
        public event ProgressEventHandler Progress;


        public Fdt2DtmContainerManager(BaseAspects baseAspects, FrameProject frameProject, IEnvironment environment)
            : base(baseAspects)
        {
            _frameProject = frameProject;
            _environment = environment;

            // The lifetime manager calls back into this object both as environment and as factory.
            // The project's DTM collection must be a DtmList for the cast below to succeed.
            _lifetimeManager = new DtmLifeTimeManager(this, this);
            ((DtmList)frameProject.DTMs).RegisterForDtmContainerEvents(_lifetimeManager.DtmEvents);

            _isDisposing = new InterlockedFlag();
            _isDisposingUnusedDtms = new InterlockedFlag();
            _disposeUnusedDtmsRequested = false;

            _callbackQueue = new CallbackQueue();
            // The queue runs from construction until Dispose, which only DisposeRequest calls.
            _callbackQueue.Start("fdt2 Container Component Frame callback handler");

            // The value is read from application configuration, and 20 is passed as the fallback
            // used when the key is absent.
            _runningDtmLimit = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"RunningFDT2DTMLimit\"]", 20);
            _frameProject.DtmLifeTimeController.MemoryOptimizationSettingChanged += HandleMemoryOptimizationSettingChanged;
        }


        #region IContainerManager members
        /// <summary>
        /// Reports the lifetime manager's running count, not the number of containers ever created.
        /// </summary>
        public int DtmContainerCount
        {
            get { return _lifetimeManager.RunningDtmCount; }
        }


        public bool HasRunningDtm
        {
            get { return _lifetimeManager.HasRunningDtm; }
        }


        public IEnvironment Environment
        {
            get { return _environment; }
        }


        public ICallbackQueue CallbackQueue
        {
            get { return _callbackQueue; }
        }


        public FrameProject FrameProject
        {
            get { return _frameProject; }
        }


        /// <summary>
        /// Called by the lifetime manager for each start; the callback it passes is handed on to
        /// the new container.
        /// </summary>
        public IDtmContainer CreateDtmContainer(StartDtmContainerArgs startArgs, IDtmLifeTimeCallback containerManager)
        {
            var container = new Fdt2DtmContainer(this, this, containerManager, startArgs);
            return container;
        }


        /// <summary>
        /// Trims unused DTMs first. Persisted data is loaded only when not forced and when a
        /// non-empty FormatId is present. For example, with forceInitNew false and an empty
        /// FormatId, the DTM is initialized new.
        /// </summary>
        public DtmContainerHolder StartNewDtm(IDtmData dtmData, bool forceInitNew = false)
        {
            DisposeUnusedDtms(false);
            var loadFromDatabase = !forceInitNew && IsLoadedFromDatabase(dtmData);
            var startArgs = new StartDtmContainerArgs(dtmData, loadFromDatabase, false, null, false);
            return _lifetimeManager.StartDtm(startArgs);
        }


        /// <summary>
        /// Unlike StartNewDtm, no trim runs first, and the load path is always used, with the
        /// import child mapping passed straight through.
        /// </summary>
        public DtmContainerHolder CreateDtmFromImportData(IDtmData dtmData, Dictionary<TopologyNode, TopologyNode> childIdMapping)
        {
            var startArgs = new StartDtmContainerArgs(dtmData, true, true, childIdMapping, false);
            return _lifetimeManager.StartDtm(startArgs);
        }


        public DtmContainerHolder LoadDtm(Guid dtmSystemTag)
        {
            // An already running container is reused; the trim still runs so the limit is kept on
            // every load.
            var containerHolder = _lifetimeManager.TryGetDtm(dtmSystemTag);
            if (containerHolder != null)
            {
                DisposeUnusedDtms(false);
                return containerHolder;
            }

            DisposeUnusedDtms(false);
            // Throws InvalidOperationException when the tag is not part of the project.
            var startArgs = BuildLoadDtmArgs(dtmSystemTag, false);
            containerHolder = _lifetimeManager.StartDtm(startArgs);
            // If protocol setup fails, the holder is released before rethrowing so the caller
            // never receives a half-initialized container.
            try
            {
                ((DtmTopology)_frameProject.Topology).InitializeActiveProtocolsOfDtmContainer(containerHolder.DtmContainer);
            }
            catch (Exception)
            {
                containerHolder.Dispose();
                throw;
            }
            return containerHolder;
        }


        public DtmContainerHolder TryGetDtmContainer(Guid dtmSystemTag)
        {
            return _lifetimeManager.TryGetDtm(dtmSystemTag);
        }


        /// <summary>
        /// The holder is disposed after the action, also when the action throws.
        /// </summary>
        internal void LoadDtmAndExecute(Guid dtmSystemTag, Action<Fdt2DtmContainer> action)
        {
            using (var container = LoadDtm(dtmSystemTag))
            {
                action((Fdt2DtmContainer)container.DtmContainer);
            }
        }


        /// <summary>
        /// The result is wrapped before the holder is released at the end of the using block.
        /// </summary>
        internal FuncResult<TResult> LoadDtmAndExecute<TResult>(Guid dtmSystemTag, Func<Fdt2DtmContainer, TResult> function)
        {
            using (var container = LoadDtm(dtmSystemTag))
            {
                var result = function((Fdt2DtmContainer)container.DtmContainer);
                return new FuncResult<TResult>(result);
            }
        }


        /// <summary>
        /// Never starts a DTM; actionAlt runs only when no container is currently running for the
        /// tag.
        /// </summary>
        internal void TryGetDtmAndExecute(Guid dtmSystemTag, Action<Fdt2DtmContainer> action, Action actionAlt = null)
        {
            var container = TryGetDtmContainer(dtmSystemTag);
            if (container != null)
            {
                using (container) action((Fdt2DtmContainer)container.DtmContainer);
            }
            else
            {
                if (actionAlt != null) actionAlt();
            }
        }


        /// <summary>
        /// Returns false for a DTM that is not running, without starting it.
        /// </summary>
        public bool IsDtmActive(Guid dtmSystemTag)
        {
            var isActive = false;
            TryGetDtmAndExecute(dtmSystemTag, container => { isActive = container.IsActive; });
            return isActive;
        }


        public void DisposeRequest(bool forced)
        {
            // Returns early when the flag is already set; the finally block clears it so a later
            // request can run.
            if (_isDisposing.CheckAndSet())
            {
                return; // Do nothing when calling DisposeRequest by another thread
            }
            try
            {
                DisposeAllDtms(forced);
                // Queue and dispatcher are released only after all DTMs are gone, since teardown
                // still goes through the containers.
                Dispose();
            }
            finally
            {
                _isDisposing.Reset();
            }
        }


        public void DisposeAllDtms(bool forced)
        {
            // The start count is captured before teardown so progress is measured against it.
            var totalCount = DtmContainerCount;
            var disposeMessageTemplate = RuntimeFrameResources.DTMContainerMng009;
            // With nothing running, no progress events are raised and nothing is logged.
            if (DtmContainerCount <= 0) return;

            LogEvent(LogEventTypeEnum.info, RuntimeFrameResources.ShutdownOfAllFDT2DtmsStarted);
            try
            {
                // The order is: close user interfaces, go offline, collect every unused DTM, then
                // dispose what remains.
                RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, 0, string.Empty, true);
                CloseAllOpenUserInterfacesOfAllDtms(forced);

                RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, 10, string.Empty, true);
                SetAllDtmsOffline(forced);

                RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, 20, string.Empty, true);
                DisposeUnusedDtms(true);

                // Progress maps the removed share onto 30 to 100. For example, with 10 at start
                // and 4 left after the trim, count is 6 and progress is 6*70/10+30 = 72.
                var count = totalCount - DtmContainerCount;
                var progress1 = 30;
                if (totalCount != 0)
                    progress1 = (int)(count * 70.0 / totalCount) + 30;
                RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, progress1, string.Empty, true);

                // The list is a snapshot so disposing containers cannot change the collection
                // being iterated.
                var containerList = CloneDtmContainerList();
                foreach (var container in containerList)
                {
                    // The message is formatted before disposal, while the container's name and tag
                    // are still read from it.
                    var message = string.Format(CultureInfo.InvariantCulture, disposeMessageTemplate, container.DtmDeviceTypeInfo.Name, container.DtmTag);
                    try
                    {
                        container.DisposeRequest(forced);
                    }
                    catch (Exception ex)
                    {
                        // When forced, the failure is logged and the loop moves on to the next
                        // container. When not forced, the exception leaves the loop, passes the
                        // outer rethrow, and the finally still raises 100.
                        if (forced)
                        {
                            LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.DTMContainerMng011, ex);
                            // do not forward the event here
                        }
                        else
                        {
                            throw;
                        }
                    }

                    var progress2 = progress1;
                    if (totalCount != 0)
                        progress2 = (int)(++count * 70.0 / totalCount) + 30;
                    RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, progress2, message, true);
                }
            }
            catch (Exception ex)
            {
                if (forced)
                {
                    LogEvent(LogEventTypeEnum.exception, RuntimeFrameResources.DTMContainerMng003, ex);
                    // do not forward the event here
                }
                else
                {
                    throw;
                }
            }
            finally
            {
                // Raised on every path, including a rethrow, so listeners always see completion.
                RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, 100, string.Empty, true);
            }

            // Reached only when no exception propagated.
            LogEvent(LogEventTypeEnum.info, RuntimeFrameResources.DTMContainerMng002);
        }


        public void DisposeUnusedDtms(bool disposeAllUnusedDtms)
        {
            // Collection is currently not allowed; the request is remembered and retried from
            // HandleMemoryOptimizationSettingChanged.
            if (!_frameProject.DtmLifeTimeController.CouldCollectUnusedDtms)
            {
                _disposeUnusedDtmsRequested = true;
                return;
            }

            if (_isDisposingUnusedDtms.CheckAndSet()) return;
            try
            {
                _disposeUnusedDtmsRequested = false;
                // For example, with limit 20 and 23 running, the trim is limited, is logged and
                // runs. With 18 running and disposeAllUnusedDtms false, it returns without
                // logging.
                var isDisposingLimited = DtmContainerCount > _runningDtmLimit;
                if (!isDisposingLimited && !disposeAllUnusedDtms) return;
                
                if (isDisposingLimited)
                {
                    var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DTMContainerMng013, _runningDtmLimit, DtmContainerCount);
                    LogEvent(LogEventTypeEnum.info, message);
                }
                // The job receives the limit, a snapshot of containers and the dispose-all flag;
                // which containers it disposes is decided inside the job.
                var job = new DisposeUnusedDtmsJob(_runningDtmLimit);
                var lifeTimeList = CloneDtmContainerList();
                job.Execute(lifeTimeList.Cast<IDtmLifeTime>(), disposeAllUnusedDtms);

                var finalMessage = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DTMContainerMng014, DtmContainerCount);
                LogEvent(LogEventTypeEnum.info, finalMessage);
            }
            finally
            {
                _isDisposingUnusedDtms.Reset();
            }
        }


        /// <summary>
        /// Starts the DTM if it is not running, and releases the holder after the switch.
        /// </summary>
        public void SetDtmOnline(Guid dtmSystemTag, CommChannelContainer commContainer, Fdt.Dtm.ConnectMode connectMode)
        {
            LoadDtmAndExecute(dtmSystemTag, container => { container.GoOnline(commContainer, connectMode); });
        }


        public void SetDtmOffline(Guid dtmSystemTag, bool force)
        {
            LoadDtmAndExecute(dtmSystemTag, container => { container.GoOffline(force, true); });
        }


        // Starts a DTM that is used to access parent devices, such as HART to SerialLink.
        public DtmContainerHolder LoadDtmForGettingParent(Guid dtmSystemTag)
        {
            // Unlike LoadDtm, no trim runs and active protocols are not initialized; the parent
            // flag is passed into the start arguments.
            var startArgs = BuildLoadDtmArgs(dtmSystemTag, true);
            return _lifetimeManager.StartDtm(startArgs);
        }
        #endregion


        public EventDispatcher EventDispatcher
        {
            get
            {
                // Built on first access with its own callback queue; a read after Dispose builds a
                // new one.
                if (_eventDispatcher == null)
                {
                    var eventQueue = new CallbackQueue();
                    eventQueue.Start("fdt2 Container Component event dispatcher");
                    _eventDispatcher = new EventDispatcher(this, eventQueue, _frameProject);
                }
                return _eventDispatcher;
            }
        }


        /// <summary>
        /// The queue is stopped before being disposed, and both fields are nulled so a repeated
        /// call skips them.
        /// </summary>
        private void Dispose()
        {
            if (_callbackQueue != null)
            {
                _callbackQueue.Stop();
                _callbackQueue.Dispose();
                _callbackQueue = null;
            }

            if (_eventDispatcher != null)
            {
                _eventDispatcher.Dispose();
                _eventDispatcher = null;
            }
        }


        void CloseAllOpenUserInterfacesOfAllDtms(bool forced)
        {
            var containerList = CloneDtmContainerList();
            foreach (var container in containerList)
            {
                container.CloseAllGuis(true, forced);
            }
        }


        void SetAllDtmsOffline(bool forced)
        {
            var topology = _frameProject.Topology;
            var containerList = CloneDtmContainerList();
            foreach (var container in containerList)
            {
                // Only containers at or beyond Operational are taken offline, and this goes
                // through the topology rather than through the container.
                if (container.DTMState >= DTMStates.Operational) 
                {
                    topology.SetDtmOffline(container.DtmId, forced);
                }
            }
        }


        void RaiseProgressEvent(ProgressEventArgs.ProgressType progressType, int progress, string message, bool show)
        {
            // The handler is copied locally so an unsubscribe between the check and the call
            // cannot cause a null invocation.
            var progressEvent = Progress;
            if (progressEvent == null) return;

            var eventArgs = new ProgressEventArgs(progressType, progress, message, show);
            progressEvent(this, eventArgs);
        }


        /// <summary>
        /// Runs only when an earlier trim was deferred and the setting became enabled; the trim
        /// runs on a pool thread, not on the raising thread.
        /// </summary>
        private void HandleMemoryOptimizationSettingChanged(object sender, bool enabled)
        {
            if (_disposeUnusedDtmsRequested && enabled)
            {
                ThreadPool.QueueUserWorkItem(state => { DisposeUnusedDtms(false); });
            }
        }


        /// <summary>
        /// Each entry must be an Fdt2DtmContainer, otherwise the cast throws.
        /// </summary>
        internal List<Fdt2DtmContainer> CloneDtmContainerList()
        {
            return _lifetimeManager.CloneDtmContainerList().Cast<Fdt2DtmContainer>().ToList();
        }


        StartDtmContainerArgs BuildLoadDtmArgs(Guid dtmSystemTag, bool isGettingParentForChild)
        {
            DtmListItemBase dtmListItem;
            try
            {
                // The project's DTM list throws ArgumentOutOfRangeException for an unknown ID;
                // this is turned into InvalidOperationException.
                dtmListItem = (DtmListItemBase)_frameProject.DTMs[GuidConverter.GuidToString(dtmSystemTag)];
            }
            catch (ArgumentOutOfRangeException)
            {
                throw new InvalidOperationException("The target DTM ID does not exist in current project.");
            }

            var dtmData = dtmListItem.DtmData;
            // The stored mapping is filled in place and then passed into the start arguments.
            var childIdMapping = RestoreChildMapping(dtmData.ChildIdMapping);
            return new StartDtmContainerArgs(dtmData, true, false, childIdMapping, isGettingParentForChild);
        }


        Dictionary<TopologyNode, TopologyNode> RestoreChildMapping(Dictionary<TopologyNode, TopologyNode> childIdMapping)
        {
            // A DTM without a child mapping passes null through.
            if (childIdMapping == null) return null;

            var dtmList = _frameProject.DTMs;
            // For each pair, both the key and the value node get the same label, type info and
            // parent reference. These are taken from the value's DTM and the first parent node of
            // its topology node, so that node must have at least one parent.
            foreach (var item in childIdMapping)
            {
                var dtmSystemTagString = GuidConverter.GuidToString(item.Value.DtmSystemTag);
                var dtm = dtmList[dtmSystemTagString];
                var typeInfo = GetTypeInfo(dtm);
                var dtmLabel = dtm.TAG;

                var parentInfo = new Fdt.Communication.ChannelReference();
                var currentNode = _frameProject.Topology.AllNodes[dtmSystemTagString];
                var parentNode = currentNode.ParentNodes.First();
                parentInfo.DtmSystemTag = GuidConverter.StringToGuid(parentNode.NodeID);
                parentInfo.ChannelId = currentNode.GetCommChannelID(parentNode.NodeID);

                var parentDtm = item.Key;
                parentDtm.DtmSystemGuiLabel = dtmLabel;
                parentDtm.DtmType = typeInfo;
                parentDtm.ParentInfo = parentInfo;

                var childDtm = item.Value;
                childDtm.DtmSystemGuiLabel = dtmLabel;
                childDtm.DtmType = typeInfo;
                childDtm.ParentInfo = parentInfo;
            }
            return childIdMapping;
        }


        /// <summary>
        /// Returns null when the supported FDT version is neither 2.x nor 1.2.x.
        /// </summary>
        Fdt.Dtm.TypeInfo GetTypeInfo(IDTMListItem listItem)
        {
            var providerInfo = listItem.DTMTypeInfo;
            var interopManager = IocContainer.Resolve<IFdtInteropManager>();
            Fdt.Dtm.TypeInfo result = null;
            if (providerInfo.SupportedFDTVersion.IsFdt2X)
            {
                result = ((Fdt2TypeInfoProvider)providerInfo).Fdt2TypeInfo;
            }
            else if (providerInfo.SupportedFDTVersion.IsFdt12X)
            {
                // 1.2.x DTMs store their type info as XML, which the interop transformer converts.
                var xmlString = ((Fdt12xTypeInfoProvider)providerInfo).XmlDeviceTypeInfo;
                var transformer = interopManager.GetTypeTransformer();
                result = transformer.CreateDeviceTypeInfo(xmlString);
            }

            return result;
        }
        

        private bool IsLoadedFromDatabase(IDtmData dtmData)
        {
            if (dtmData == null || dtmData.PersistentData == null) return false;
            // An empty FormatId means there is no persisted state, so StartNewDtm initializes the
            // DTM as new.
            return dtmData.PersistentData.FormatId != Guid.Empty;
        }
    }
}
