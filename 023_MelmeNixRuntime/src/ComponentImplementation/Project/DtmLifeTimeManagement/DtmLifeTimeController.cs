/*
 * Decides when unused DTMs may be collected and manages the life cycle of DTM containers.
 * DtmLifeTimeController combines an external on/off flag with a nesting counter of internal
 * disables, and it reports each change of the combined result through
 * MemoryOptimizationSettingChanged. DtmLifeTimeManager keeps its containers in three maps keyed by
 * system tag: starting, running and releasing. StartDtm creates or reuses containers, and the
 * OnContainerStarted, OnContainerReleasing and OnContainerReleased callbacks move them between the
 * maps, always under one lock.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Fdt.Frame.ImportExport;
using Fdt.FrameComponent.Utilities;
using Fdt.InteractionManager.Interfaces;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.ComponentImplementation.Project.Actions;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    /// <summary>
    /// Control DTM for no longer use.
    /// </summary>
    class DtmLifeTimeController : BaseAspects
    {
        public DtmLifeTimeController(BaseAspects baseAspects):base(baseAspects)
        {
            _syncRoot = new object();
            _externallyEnabled = true;
            _internalDisableCounter = 0;

            // The setting is read with a default of true. When it is false, both internal enable
            // and disable calls return at once and only the external flag decides.
            _diableCollectUnusedDtmWhileHeavyOperations =
                Settings.GetSetting(
                    "configuration/appSettings/settings/add[@key = \"DisableCollectUnusedDtmWhileHeavyOperations\"]", true);
        }

        /// <summary>
        /// Get or set externally the flag whether to enable memory optimization.
        /// This flag can be changed during run-time.
        /// Although optimization is disabled externally, DTM could also be collected during some heavy operations in DTM container.
        /// In those cases, once the operation ends, DTM will not be collected.
        /// </summary>
        internal bool IsMemoryOptimizationExternallyEnabled
        {
            get { return _externallyEnabled; }
            set
            {
                // The monitor records the combined state before the change and raises the event on
                // dispose only if that state differs. For example, turning the external flag on
                // while the internal counter is 2 logs the change but raises no event.
                using (new SettingMonitor(this))
                {
                    _externallyEnabled = value;
                    LogEvent(LogEventTypeEnum.intern,
                               _externallyEnabled
                                   ? RuntimeFrameResources.RuntimeFrameMemoryOptimizationEnabledExternal
                                   : RuntimeFrameResources.RuntimeFrameMemoryOptimizationDisabledExternal);
                }
            }
        }

        internal bool CouldCollectUnusedDtms
        {
            get
            {
                lock (_syncRoot)
                {
                    // Collection is allowed only when the external flag is on and no internal
                    // disable is pending.
                    return _externallyEnabled && _internalDisableCounter == 0;
                }
            }
        }

        internal void InternalEnableMemoryOptimization()
        {
            if (!_diableCollectUnusedDtmWhileHeavyOperations) { return; }

            using (new SettingMonitor(this))
            {
                bool turnOn = false;
                lock (_syncRoot)
                {
                    // Calls nest, so each disable needs one matching enable. Two disables take the
                    // counter to 2. The first enable takes it to 1 and does not log. The second
                    // takes it to 0, which logs and, if the external flag is on, raises the event.
                    // An enable with no pending disable drives the counter below zero and throws.
                    --_internalDisableCounter;
                    if (_internalDisableCounter < 0)
                    {
                        throw new InvalidOperationException(
                            RuntimeFrameResources.RuntimeFrameMemoryOptimizationInternalDisableInvalidState);
                    }
                    if (_internalDisableCounter == 0)
                    {
                        turnOn = true;
                    }
                }
                // Logging runs outside the lock, and the event is raised afterwards when the
                // monitor is disposed.
                if (turnOn)
                {
                    LogEvent(LogEventTypeEnum.intern,
                             RuntimeFrameResources.RuntimeFrameMemoryOptimizationEnabledInternal);
                }
            }
        }

        internal void InternalDisableMemoryOptimization()
        {
            if (!_diableCollectUnusedDtmWhileHeavyOperations) { return; }
            
            using (new SettingMonitor(this))
            {
                bool turnOff = false;
                lock (_syncRoot)
                {
                    // Only the step from 0 to 1 logs, since further nested disables do not change
                    // the outcome.
                    ++_internalDisableCounter;
                    if (_internalDisableCounter == 1)
                    {
                        turnOff = true;
                    }
                }
                if (turnOff)
                {
                    LogEvent(LogEventTypeEnum.intern,
                             RuntimeFrameResources.RuntimeFrameMemoryOptimizationDisabledInternal);
                }
            }
        }

        internal event MemoryOptimizationSettingChangedEvent MemoryOptimizationSettingChanged;

        private readonly object _syncRoot;
        private readonly bool _diableCollectUnusedDtmWhileHeavyOperations;
        private int _internalDisableCounter;
        private bool _externallyEnabled;

        private void RaiseMemoryOptimizationSettingChanged(bool enabled)
        {
            // The delegate is copied to a local, so a handler removed by another thread between
            // the null check and the call cannot cause a null invocation.
            var handler = MemoryOptimizationSettingChanged;
            if (handler != null)
            {
                handler(this, enabled);
            }
        }

        /// <summary>
        /// Compares CouldCollectUnusedDtms at construction and at disposal, so one settings change
        /// raises at most one event, carrying the new value.
        /// </summary>
        class SettingMonitor : IDisposable
        {
            public SettingMonitor(DtmLifeTimeController controller)
            {
                _controller = controller;
                _initialState = _controller.CouldCollectUnusedDtms;
            }

            public void Dispose()
            {
                if (_controller == null) { return; }

                var currentState = _controller.CouldCollectUnusedDtms;
                if (currentState != _initialState)
                {
                    _controller.RaiseMemoryOptimizationSettingChanged(currentState);
                }
                // Clearing the reference makes a second Dispose do nothing.
                _controller = null;
            }

            private DtmLifeTimeController _controller;
            private readonly bool _initialState;
        }
    }

    /// <summary>
    /// Control DTM Container lifetime.
    /// </summary>
    class DtmLifeTimeManager : BaseAspects, IDtmLifeTimeManager, IDtmLifeTimeCallback
    {
        private readonly IDtmContainerFactory _dtmContainerFactory;
        /// <summary>
        /// A container moves between these three maps only through the calls below, and each map is
        /// read or changed only under _containersLock.
        /// </summary>
        private readonly Dictionary<Guid, IDtmContainer> _runningDtmContainers;
        private readonly Dictionary<Guid, IDtmContainer> _startingDtmContainers;
        private readonly Dictionary<Guid, IDtmContainer> _releasingDtmContainers;
        private readonly object _containersLock;
        /// <summary>
        /// Forwards events of registered containers to DtmEvents. A container is registered on
        /// creation and unregistered when its release begins.
        /// </summary>
        private readonly DtmProxyEventsConnector _eventConnertor;

        public DtmLifeTimeManager(BaseAspects baseAspects, IDtmContainerFactory dtmContainerFactory)
            : base(baseAspects)
        {
            _runningDtmContainers = new Dictionary<Guid, IDtmContainer>();
            _startingDtmContainers = new Dictionary<Guid, IDtmContainer>();
            _releasingDtmContainers = new Dictionary<Guid, IDtmContainer>();
            _containersLock = new object();
            _dtmContainerFactory = dtmContainerFactory;

            DtmEvents = new DTMProxyEvents();
            _eventConnertor = new DtmProxyEventsConnector(DtmEvents);
        }

        public bool HasRunningDtm
        {
            get
            {
                lock (_containersLock)
                {
                    // True only if some entry in the running map also reports IsRunning.
                    return _runningDtmContainers.Values.Any((container) => container.IsRunning);
                }
            }
        }

        /// <summary>
        /// The number of starting container.
        /// </summary>
        public int StartingDtmCount
        {
            get
            {
                lock (_containersLock)
                {
                    return _startingDtmContainers.Count;
                }
            }
        }

        /// <summary>
        /// Each count is read under the lock but may change as soon as it is returned.
        /// </summary>
        public int RunningDtmCount
        {
            get
            {
                lock (_containersLock)
                {
                    return _runningDtmContainers.Count;
                }
            }
        }

        public int ReleasingDtmCount
        {
            get
            {
                lock (_containersLock)
                {
                    return _releasingDtmContainers.Count;
                }
            }
        }

        /// <summary>
        /// Event sink for DTM Container instance.
        /// </summary>
        public DTMProxyEvents DtmEvents { get; private set; }

        /// <summary>
        /// Start DTM Container if not started. Otherwise return holder directly.
        /// </summary>
        public DtmContainerHolder StartDtm(StartDtmContainerArgs args)
        {
            // holder is set only when a new container is created. The finally block disposes it
            // after the start path has returned its own holder, so it covers only the span between
            // leaving the lock and that point.
            DtmContainerHolder holder = null;
            try
            {
                IDtmContainer container;
                bool startingInAnotherThread, releasingInAnotherThread;
                bool createdNewContainer = false;
                lock (_containersLock)
                {
                    // Lookups use the DTM id turned into a Guid, while a new container is stored
                    // under its own SystemTag. The two must agree for later calls to find it.
                    var tag = GuidConverter.StringToGuid(args.DtmData.DtmId);
                    if (_runningDtmContainers.TryGetValue(tag, out container))
                    {
                        return WrapDtmContainer(container);
                    }

                    startingInAnotherThread = _startingDtmContainers.TryGetValue(tag, out container);
                    if (false == startingInAnotherThread)
                    {
                        releasingInAnotherThread = _releasingDtmContainers.TryGetValue(tag, out container);
                    }
                    else
                    {
                        releasingInAnotherThread = false;
                    }

                    // A new container is created, registered for events and added to the starting
                    // map only when no other thread is starting or releasing this DTM. All of this
                    // happens inside the lock, so two threads cannot both create one.
                    if (false == startingInAnotherThread && false == releasingInAnotherThread)
                    {
                        container = _dtmContainerFactory.CreateDtmContainer(args, this);
                        holder = WrapDtmContainer(container);
                        _eventConnertor.Register(container.Events);
                        _startingDtmContainers.Add(container.SystemTag, container);
                        createdNewContainer = true;
                    }
                }

                // Starting and waiting happen outside the lock, so other DTMs can be started or
                // released in the meantime.
                if (createdNewContainer)
                {
                    return StartNewlyCreatedDtmContainer(container);
                }
                if (startingInAnotherThread)
                {
                    return StartDtmWhileStartingInAnotherThread(container, args);
                }

                return StartDtmWhileReleasingInAnotherThread(container, args);
            }
            finally
            {
                if (null != holder)
                {
                    holder.Dispose();
                }
            }
        }

        /// <summary>
        /// Start newly-created DTM Container firmly.
        /// </summary>
        private DtmContainerHolder StartNewlyCreatedDtmContainer(IDtmContainer container)
        {
            LogAction("StartNewlyCreatedDtmContainer", container);

            // On success the container stays in the starting map, and only a later
            // OnContainerStarted(container, true) moves it to running. Every failure path calls
            // OnContainerStarted with false, which removes it from the starting map so a later
            // StartDtm can create a fresh container.
            bool succeed = false;
            try
            {
                container.StartDtm();
                succeed = container.WaitForStarted(false);

                if (false == succeed)
                {
                    throw new DTMStartException(this, container.DtmId, "Start DTM failed.");
                }

                return WrapDtmContainer(container);
            }
            catch (DTMNotInstalledException)
            {
                throw;
            }
            catch (Exception ex)
            {
                // Any other exception, including the DTMStartException thrown above when
                // WaitForStarted returns false, surfaces wrapped in a DTMStartException.
                throw new DTMStartException(this, container.DtmId, "Start DTM failed.", ex);
            }
            finally
            {
                if (false == succeed)
                {
                    OnContainerStarted(container, false);
                }
            }
        }

        /// <summary>
        /// Start DTM when DTM is starting in Another thread.
        /// </summary>
        private DtmContainerHolder StartDtmWhileStartingInAnotherThread(IDtmContainer container, StartDtmContainerArgs args)
        {
            LogAction("StartDtmWhileStartingInAnotherThread", container);

            // The container is returned directly only when a child is fetching its parent and the
            // start succeeded. Otherwise StartDtm runs again and re-reads the maps. A container
            // that is now running is returned. One whose start failed has left the starting map,
            // so a new one is created.
            var started = container.WaitForStarted(args.IsGettingParentForChild);
            if (args.IsGettingParentForChild & started)
            {
                // Child DTM is getting parent while DTM starting is ongoing.
                // Parent is strongly required, and it has started, just return while resouces is still valid.

                return WrapDtmContainer(container);
            }

            return StartDtm(args);
        }

        /// <summary>
        /// Start DTM when DTM is releasing in Another thread.
        /// </summary>
        private DtmContainerHolder StartDtmWhileReleasingInAnotherThread(IDtmContainer container, StartDtmContainerArgs args)
        {
            LogAction("StartDtmWhileReleasingInAnotherThread", container);

            // Once the release finishes, StartDtm runs again. A successful release removed the
            // entry, so a new container is created. A failed release put the container back into
            // the running map, so it is returned.
            container.WaitForReleased();
            
            return StartDtm(args);
        }

        /// <summary>
        /// Get a DTM instance uniqely identified by given system tag.
        /// If a DTM with this system tag is running, return a DtmContainerHolder of this DTM.
        /// Otherwise return null.
        /// </summary>
        public DtmContainerHolder TryGetDtm(Guid systemTag)
        {
            lock (_containersLock)
            {
                IDtmContainer container;
                _runningDtmContainers.TryGetValue(systemTag, out container);
                // Only the running map is searched, so a DTM that is still starting or already
                // releasing gives null.
                return container == null ? null : WrapDtmContainer(container);
            }
        }

        public bool IsDtmActive(Guid systemTag)
        {
            lock (_containersLock)
            {
                IDtmContainer container;
                _runningDtmContainers.TryGetValue(systemTag, out container);
                // A DTM outside the running map counts as inactive.
                return container == null ? false : container.IsActive;
            }
        }

        public ReadOnlyCollection<IDtmContainer> CloneDtmContainerList()
        {
            lock (_containersLock)
            {
                // The running containers are copied under the lock, so callers can enumerate the
                // list while other threads change the maps.
                return new List<IDtmContainer>(_runningDtmContainers.Values).AsReadOnly();
            }
        }

        /// <summary>
        /// Add DTM container to internal Containers.
        /// </summary>
        public void OnContainerStarted(IDtmContainer container, bool succeed)
        {
            lock (_containersLock)
            {
                var sysTag = container.SystemTag;
                // A report for a container not in the starting map is ignored, so a second report
                // for the same start has no effect.
                if (!_startingDtmContainers.ContainsKey(sysTag))
                {
                    return;
                }

                _startingDtmContainers.Remove(sysTag);
                // A failed start drops the container from every map, and a successful one moves it
                // to running.
                if (succeed)
                {
                    _runningDtmContainers.Add(sysTag, container);
                }
            }
        }

        /// <summary>
        /// Make sure no other threads are waiting for the release.
        /// Otherwise, timeout happens.
        /// </summary>
        public bool OnContainerReleasing(IDtmContainer container)
        {
            lock (_containersLock)
            {
                IDtmContainer dtm;
                bool exist = _runningDtmContainers.TryGetValue(container.SystemTag, out dtm);
                // Returns false and leaves the maps unchanged when no running entry has this tag
                // or when the entry is a different instance with the same tag.
                if (!exist || container != dtm)
                {
                    LogAction("OnContainerReleasing no running DTM", container);

                    return false;
                }

                LogAction("OnContainerReleasing", container);

                _eventConnertor.Unregister(container.Events);

                _runningDtmContainers.Remove(container.SystemTag);
                // Dictionary.Add throws if a container with this tag is already releasing.
                _releasingDtmContainers.Add(container.SystemTag, container);

                return true;
            }
        }

        public void OnContainerReleased(IDtmContainer container, bool succeed)
        {
            lock (_containersLock)
            {
                if (succeed)
                {
                    LogAction("OnContainerReleased", container);

                    // After a successful release the container is in no map, so a later StartDtm
                    // creates a new one.
                    _releasingDtmContainers.Remove(container.SystemTag);
                }
                else
                {
                    LogAction("OnContainerReleased failed, move DTM back to running", container);

                    _releasingDtmContainers.Remove(container.SystemTag);
                    // A failed release makes the container running again. Its events, unregistered
                    // at OnContainerReleasing, are registered again here.
                    _runningDtmContainers.Add(container.SystemTag, container);
                    _eventConnertor.Register(container.Events);
                }
            }
        }

        private DtmContainerHolder WrapDtmContainer(IDtmContainer container)
        {
            // The lock is re-entrant for the same thread, so calls from StartDtm or TryGetDtm,
            // which already hold it, do not block.
            lock (_containersLock)
            {
                return new DtmContainerHolder(container, this, "Hold DTM Container temporarily for Start DTM");
            }
        }

        private void LogAction(string action, object obj)
        {
            // Prefixes the action with the object's hash code as eight hex digits. For example, a
            // hash of 255 gives "[000000FF][M] OnContainerReleasing".
            MemoryLogger.Instance.Log(string.Format("[{0:X8}][M] {1}", obj.GetHashCode(), action));
        }
    }
}
