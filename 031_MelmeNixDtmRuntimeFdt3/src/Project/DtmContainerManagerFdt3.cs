using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime.Actions;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;

namespace MelmeNix.DtmRuntime.Fdt3.Project
{
    /// <summary>
    /// This class implements the <see cref="IDtmContainerFactory"/> interface and manages DTMs. It creates and starts <see cref="IDtmContainer"/>s,
    /// offers access to the topology and processes certain requests that have been sent to the container.
    /// </summary>
    internal class DtmContainerManagerFdt3 : BaseAspectsFdt3, IDtmContainerManagerFdt3, IDtmContainerManagerBase, IDtmContainerEnvironmentFdt3, IDtmContainerFactory
    {
        #region fields

        /// <summary>
        /// The DTM life time manager that takes care of container life time, garbage collection etc.
        /// </summary>
        private readonly IDtmLifeTimeManager lifeTimeManager;

        /// <summary>
        /// The minimum number of concurrent DTM container instances.
        /// </summary>
        private readonly int minDtmCount;
        /// <summary>
        /// Guards DisposeRequest against a second shutdown started while one is still running.
        /// </summary>
        private readonly InterlockedFlag disposingDtmContainerManager;
        /// <summary>
        /// Guards DisposeUnusedDtms against running twice at once, for example from a pool thread
        /// and the main thread.
        /// </summary>
        private readonly InterlockedFlag TryDisposingUnusedDtms;
        private readonly IDtmRuntimeProject project;
        private readonly IEnvironment environment;

        /// <summary>
        /// A <see cref="CallbackQueue"/> instance that takes care of DTM callbacks which have be be executed in order.
        /// </summary>
        private CallbackQueue callbackQueue;

        /// <summary>
        /// Created lazily by the ChildDtmEventDispatcher property and released in Release.
        /// </summary>
        private IChildDtmEventDispatcher childDtmEventDispatcher;

        /// <summary>
        /// Set when a collection was skipped because memory optimisation forbade it, so it can be
        /// retried once it is allowed again.
        /// </summary>
        private bool tryCollectUnusedDtms;

        #endregion

        #region events

        /// <summary>
        /// Progress report about the status of an ongoing asynchronous request.
        /// </summary>
        public event ProgressEventHandler Progress;

        #endregion

        #region constructor

        /// <summary>
        /// Constructor of the class.
        /// </summary>
        /// <param name="aspects">A <see cref="IBaseAspects"/> implementation.</param>
        /// <param name="project">The <see cref="IDtmRuntimeProject"/> that holds the topology and the device list.</param>
        /// <param name="environment">A <see cref="IEnvironment"/> implementation.</param>
        public DtmContainerManagerFdt3(IBaseAspects aspects, IDtmRuntimeProject project, IEnvironment environment)
            : base(aspects)
        {
            this.project = project;
            this.environment = environment;

            // Registered in the shared container before the copy, so other clients can resolve
            // this manager.
            IocContainer.RegisterInstance<IDtmContainerManagerFdt3>(this);

            // The following registrations go into a private copy, so this manager's own aspects,
            // factory and environment are only seen by the containers it creates.
            IocContainer = IocContainer.CreateCopy();
            IocContainer.RegisterInstance<IBaseAspects>(this);
            IocContainer.RegisterInstance<IDtmContainerFactory>(this);
            IocContainer.RegisterInstance<IDtmContainerEnvironmentFdt3>(this);

            // Resolved from the copy, so the life time manager gets this instance as its factory
            // and environment.
            lifeTimeManager = IocContainer.Resolve<IDtmLifeTimeManager>(true);
            project.RuntimeDtmList.RegisterForDtmContainerEvents(lifeTimeManager.DtmEvents);

            disposingDtmContainerManager = new InterlockedFlag();
            TryDisposingUnusedDtms = new InterlockedFlag();

            tryCollectUnusedDtms = false;
            callbackQueue = new CallbackQueue();
            callbackQueue.Start(GetType().FullName);

            // Below this count idle containers are kept; with the default, at most 20 stay alive
            // before unused ones are freed.
            minDtmCount = Settings.GetSetting(SettingsFdt3.DtmContainerMinDtmCount, 20);

            // Retries a collection that was skipped earlier, but only when the setting now allows
            // it.
            project.DtmLifeTimeController.MemoryOptimizationSettingChanged += (sender, couldCollectUnusedDtms) =>
            {
                if (tryCollectUnusedDtms && couldCollectUnusedDtms)
                {
                    // Runs on a pool thread so the code raising the setting change is not held up
                    // by the disposal.
                    ThreadPool.QueueUserWorkItem(CheckUnusedDtms);
                }
            };
        }
        #endregion



        #region properties
        /// <summary>
        /// Gets the number of DTM containers.
        /// </summary>
        public int DtmContainerCount => lifeTimeManager.RunningDtmCount;

        /// <summary>
        /// Gets a boolean value that indicates if the container manager contains at least on running DTM instance.
        /// </summary>
        public bool HasRunningDtm => lifeTimeManager.HasRunningDtm;

        /// <summary>
        /// Gets the current <see cref="IEnvironment"/> instance.
        /// </summary>
        public IEnvironment Environment => environment;

        /// <summary>
        /// Gets the synchronous callback queue that is responsible for coordinating the execution og DTM specific callbacks.
        /// </summary>
        public ICallbackQueue CallbackQueue => callbackQueue;

        /// <summary>
        /// Gets the current frame project.
        /// </summary>
        public IDtmRuntimeProject FrameProject => project;

        /// <summary>
        /// Gets a <see cref="IChildDtmEventDispatcher"/> instance for event distribution. Some DTMs need events from other DTMs in the topology.
        /// The event dispatcher will receive such events and dispatch them to the interested parties.
        /// </summary>
        public IChildDtmEventDispatcher ChildDtmEventDispatcher =>
            childDtmEventDispatcher ?? (childDtmEventDispatcher = new ChildDtmEventDispatcher(this, "ChildDtmEventDispatcher")); 
        #endregion

        #region methods
        /// <summary>
        /// Creates a new <see cref="IDtmContainerFdt3"/> instance and registers it at the container manager.
        /// </summary>
        /// <param name="args">Arguments for the new instance.</param>
        /// <param name="lifeTimeCallback">Callback interface of the creator.</param>
        /// <returns>A <see cref="IDtmContainer"/>.</returns>
        public IDtmContainer CreateDtmContainer(StartDtmContainerArgs args, IDtmLifeTimeCallback lifeTimeCallback)
        {
            return new DtmContainerFdt3(this, lifeTimeCallback, args);
        }

        /// <summary>
        /// Creates a new <see cref="IDtmContainerFdt3"/> instance from a <see cref="DtmData"/> and with a new DTM instance id.
        /// Its use cases are when you need a new DTM instance, caused by a new FDT3 project or drag and drop a DTM into the topology.
        /// </summary>
        /// <param name="dtmData">DTM Data.</param>
        /// <param name="skipChecks">
        /// Force to load DTM even if the device type does not match or the DTM is a Fdt2 DTM.
        /// </param>
        /// <returns>A <see cref="DtmContainerHolder"/>.</returns>
        public DtmContainerHolder StartNewDtm(IDtmData dtmData, bool skipChecks = false)
        {
            // Frees idle containers first so the new instance does not push the count further
            // above the minimum.
            DisposeUnusedDtms(force: false);

            // With skipChecks the data is treated as not persistent, whatever it holds.
            bool hasPersistentData = !skipChecks && HasDtmData(dtmData);
            var startArgs = new StartDtmContainerArgs(dtmData, hasPersistentData, false, null, false);
            return lifeTimeManager.StartDtm(startArgs);
        }

        /// <summary>
        /// Creates a new <see cref="IDtmContainerFdt3"/> instance, using a <see cref="TopologyNode"/> from another project and generates a new id.
        /// This instance can be used with a different parent and must be imported (<see cref="IDtmContainerFdt3.ImportDtm(Dictionary{TopologyNode, TopologyNode})"/>)
        /// to actually work with the new mapping.
        /// </summary>
        /// <param name="dtmData">DTM data.</param>
        /// <param name="idMapping">The old/new id mapping.</param>
        /// <returns>The <see cref="DtmContainerHolder"/>.</returns>
        public DtmContainerHolder CreateDtmFromImportData(IDtmData dtmData, Dictionary<TopologyNode, TopologyNode> idMapping)
        {
            // Import data always counts as persistent and is marked as an import; the mapping is
            // applied later by ImportDtm.
            var startArgs = new StartDtmContainerArgs(dtmData, true, true, idMapping, false);
            return lifeTimeManager.StartDtm(startArgs);
        }

        /// <summary>
        /// Loads a DTM container for an existing DTM instance. The DTM instance id tells the DTM container which DTM to load.
        /// </summary>
        /// <param name="dtmInstanceId">The id of the DTM instance.</param>
        /// <returns>A <see cref="DtmContainerHolder"/>.</returns>
        public DtmContainerHolder LoadDtm(Guid dtmInstanceId)
        {
            var dtmContainerHolder = lifeTimeManager.TryGetDtm(dtmInstanceId);
            if (dtmContainerHolder != null)
            {
                // Even a running container triggers a collection pass, so idle ones are freed on
                // every load.
                DisposeUnusedDtms(force:false);
                return dtmContainerHolder;
            }

            DisposeUnusedDtms(force:false);
            // Throws InvalidOperationException when the project has no list entry for this id.
            var startArgs = CreateStartContainerArgsFor(dtmInstanceId, false);
            dtmContainerHolder = lifeTimeManager.StartDtm(startArgs);
            try
            {
                // If protocol set-up fails, the holder is disposed before rethrowing so no
                // half-started container stays referenced.
                project.RuntimeTopology.InitializeActiveProtocolsOfDtmContainer(dtmContainerHolder.DtmContainer);
            }
            catch (Exception)
            {
                dtmContainerHolder.Dispose();
                throw;
            }

            return dtmContainerHolder;
        }

        /// <summary>
        /// Returns a holder of a <see cref="IDtmContainer"/> instance or null. Contrary to <see cref="LoadDtm(Guid)"/> this method
        /// only works if the DTM container is running.
        /// </summary>
        /// <param name="dtmInstanceId">The id of the DTM instance.</param>
        /// <returns>A <see cref="IDtmContainer"/> or null.</returns>
        public DtmContainerHolder TryGetDtmContainer(Guid dtmInstanceId)
        {
            return lifeTimeManager.TryGetDtm(dtmInstanceId);
        }

        /// <summary>
        /// Loads a DTM with a specific instance id and via action callback accesses the loaded DTM.
        /// </summary>
        /// <param name="dtmId">The DTM instance id.</param>
        /// <param name="action">The function to be called with the loaded DTM.</param>
        public void LoadDtmAndExecute(Guid dtmId, Action<IDtmContainerFdt3> action)
        {
            // Disposing the holder releases this use of the container; a returned container can
            // then be freed by a later collection.
            using (var dtmContainerHolder = LoadDtm(dtmId))
            {
                action((IDtmContainerFdt3)dtmContainerHolder.DtmContainer);
            }
        }

        /// <summary>
        /// Loads a DTM with a specific instance id and via action callback accesses the loaded DTM and return a value of the 
        /// expected type. If that DTM is not available or active is a null safe.
        /// </summary>
        /// <typeparam name="TResult">The type of the returned value of the callback, actually the result of the executed code block.</typeparam>
        /// <param name="dtmId">The DTM instance id.</param>
        /// <param name="func">The function to be called with the loaded DTM.</param>
        /// <returns>A value of the type specified in the method signature.</returns>
        public FuncResult<TResult> LoadDtmAndExecute<TResult>(Guid dtmId, Func<IDtmContainerFdt3, TResult> func)
        {
            using (var dtmContainerHolder = LoadDtm(dtmId))
            {
                return new FuncResult<TResult>(func((IDtmContainerFdt3)dtmContainerHolder.DtmContainer));
            }
        }

        /// <summary>
        /// Tries to get a running DTM container with a specific id and if that DTM container exists executes the passed callback action. Also
        /// makes sure that the  passed fallback action is called if the DTM container does not exist.
        /// </summary>
        /// <param name="dtmId">The id of the DTM.</param>
        /// <param name="action">The action to be performed if the container exists.</param>
        /// <param name="fallBackAction">A callback that is called if the DTM container does not exist.</param>
        public void TryGetDtmAndExecute(Guid dtmId, Action<IDtmContainerFdt3> action, Action fallBackAction = null)
        {
            var container = TryGetDtmContainer(dtmId);
            if (container != null)
            {
                using (container)
                {
                    action((IDtmContainerFdt3)container.DtmContainer);
                }
            }
            else
            {
                // Only called when no running container exists; nothing is loaded here.
                fallBackAction?.Invoke();
            }
        }

        /// <summary>
        /// Gets a boolean value that indicates if the DTM container with the passed id is active.
        /// </summary>
        /// <param name="dtmId">A DTM id.</param>
        /// <returns>A boolean value.</returns>
        public bool IsDtmActive(Guid dtmId)
        {
            // Stays false when the container is not running, because only the action changes it.
            bool dtmIsActive = false;

            // fallBackAction is not needed
            TryGetDtmAndExecute(dtmId, tc => dtmIsActive = tc.IsActive);

            return dtmIsActive;
        }

        /// <summary>
        /// Changes the culture of the container.
        /// </summary>
        /// <param name="cultureInfo">The new <see cref="CultureInfo"/> to be used.</param>
        public void ChangeCulture(CultureInfo cultureInfo)
        {
            IocContainer
                .Resolve<Fdt.ClrExtension.IObjectLoader>(true)
                .ChangeCulture(cultureInfo);
        }

        /// <summary>
        /// Request the shutdown of the DTM container manager. This will dispose all running DTMs.
        /// </summary>
        /// <param name="force">If set to true no Exceptions will be thrown in cases where a DTM request cannot be executed.</param>
        public void DisposeRequest(bool force)
        {
            // A second call while shutdown is in progress returns at once without waiting.
            if (disposingDtmContainerManager.CheckAndSet())
            {
                return;
            }

            try
            {
                // All DTMs go first, then the queue, dispatcher and the private IoC copy; the flag
                // is reset even if this throws.
                DisposeAllDtms(force);
                Release();
            }
            finally
            {
                disposingDtmContainerManager.Reset();
            }
        }

        /// <summary>
        /// Disposes a particular DTM container.
        /// </summary>
        /// <param name="dtmId">The DTM instance id.</param>
        /// <param name="force">True if the DTM should be disposed even if living child containers hinder regular disposal.</param>
        /// <param name="disposeRegisteredInstances">True if all registered instances should be disposed.</param>
        public void DisposeDtm(Guid dtmId, bool force, bool disposeRegisteredInstances)
        {
            var dtmContainerHolder = TryGetDtmContainer(dtmId);
            if (dtmContainerHolder != null)
            {
                var dtmContainer = (IDtmContainerFdt3)dtmContainerHolder.DtmContainer;
                // The holder is released before the request so this call's own reference does not
                // keep the container in use.
                dtmContainerHolder.Dispose();
                dtmContainer.DisposeRequest(force);
            }
        }

        /// <summary>
        /// Disposes all running DTM container instances. Use this method from the main application thread in order to avoid thread synchronization issues.
        /// </summary>
        /// <param name="force">
        /// Forces the disposal of DTMs in case one or more child containers are in a state that prevents regular disposal.
        /// Types of state that can prevent regular disposal:
        /// 1) Busy State
        /// 2) CommServer/Gateway DTM is in the middle of a scan.
        /// 3) DTM currently blocks because an event from a device specific handler like Modbus is expected.
        /// </param>
        public void DisposeAllDtms(bool force)
        {
            // Kept as the start count so the progress below can measure how many have gone.
            var containerCount = DtmContainerCount;
            var logText = DtmRuntimeFdt3Resources.DTMContainerMng009;

            // Returns before any progress is sent, so listeners see nothing when no DTM runs.
            if (DtmContainerCount <= 0)
            {
                return;
            }

            LogEvent(LogEventTypeEnum.Status, DtmRuntimeFdt3Resources.ShutdownOfAllFDT2DtmsStarted);

            try
            {
                SendProgress(ProgressEventArgs.ProgressType.Disposing, 0, string.Empty, dtmSpecific:true);

                // Shutdown order: close user interfaces, go offline, free idle containers, then
                // dispose the rest; progress goes 0, 10, 20, then 30 to 100.
                CloseAllOpenUserInterfacesOfAllDtms(force);
                SendProgress(ProgressEventArgs.ProgressType.Disposing, 10, string.Empty, dtmSpecific:true);

                GetAllDtmsOffline(force);
                SendProgress(ProgressEventArgs.ProgressType.Disposing, 20, string.Empty, dtmSpecific:true);

                // Forced, so idle containers are freed even at or below the minimum count.
                DisposeUnusedDtms(force: true);

                // Number already freed by the forced collection; it maps onto the 30 to 100 range.
                // Example: 10 containers and 4 freed gives 4 * 70 / 10 + 30 = 58.
                var lastProgress = containerCount - DtmContainerCount;
                var progress = 30;
                if (containerCount != 0)
                {
                    progress = (int)(lastProgress * 70.0 / containerCount) + 30;
                }

                SendProgress(ProgressEventArgs.ProgressType.Disposing, progress, string.Empty, dtmSpecific:true);

                // Iterate over a snapshot as the container list may change while we are working on its items.
                foreach (var dtmContainerFdt3 in CloneDtmContainerList())
                {
                    // The message is built before the request so name and tag can still be read.
                    var msg = string.Format(CultureInfo.InvariantCulture, logText, dtmContainerFdt3.DtmDeviceTypeInfo.Name, dtmContainerFdt3.DtmTag);

                    try
                    {
                        dtmContainerFdt3.DisposeRequest(force);
                    }
                    catch (Exception ex)
                    {
                        // Without force the first failure stops the loop and reaches the outer
                        // handler, which rethrows as well.
                        if (!force)
                        {
                            throw;
                        }

                        LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt3Resources.DTMContainerMng011, ex);
                    }

                    var itemProgress = progress;
                    if (containerCount != 0)
                    {
                        // Counts on from the collection result; with 10 containers and 4 freed,
                        // the first item here reports 5 * 70 / 10 + 30 = 65.
                        itemProgress = (int)(++lastProgress * 70.0 / containerCount) + 30;
                    }

                    SendProgress(ProgressEventArgs.ProgressType.Disposing, itemProgress, msg, dtmSpecific:true);
                }
            }
            catch (Exception ex)
            {
                if (!force)
                {
                    throw;
                }

                LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt3Resources.DTMContainerMng003, ex);
            }
            finally
            {
                // 100 is always sent, also after a failure, so progress displays can close.
                SendProgress(ProgressEventArgs.ProgressType.Disposing, 100, string.Empty, dtmSpecific:true);
            }

            LogEvent(LogEventTypeEnum.Status, DtmRuntimeFdt3Resources.DTMContainerMng002);
        }

        /// <summary>
        /// Disposes DTMs that are not marked as in use until the minimum DTM container count is reached.
        /// </summary>
        /// <param name="force">True if the DTM should be disposed even if living child containers hinder regular disposal.</param>
        /// <param name="exclusionList">
        /// List of dtmInstanceIds that should be disposed the very last. This list is ordered in regarding to their
        /// disposing needs. As they have highly dependable items, this order (first dispose the first item) must be kept.
        /// </param>
        public void DisposeUnusedDtms(bool force, IReadOnlyList<string> exclusionList = null)
        {
            // While memory optimisation forbids collection, the request is only remembered; the
            // setting change handler retries it later.
            if (project.DtmLifeTimeController.CouldCollectUnusedDtms == false)
            {
                tryCollectUnusedDtms = true;
                return;
            }

            // A collection already in progress makes this call return without waiting.
            if (TryDisposingUnusedDtms.CheckAndSet())
            {
                return;
            }

            try
            {
                tryCollectUnusedDtms = false;

                // With force the job also runs when the count is at or below the minimum; the
                // status line is written only when above it.
                var doDisposeUnusedDtms = DtmContainerCount > minDtmCount;

                if (!doDisposeUnusedDtms && !force)
                {
                    return;
                }

                string logMessage;
                if (doDisposeUnusedDtms)
                {
                    logMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DTMContainerMng013, minDtmCount, DtmContainerCount);
                    LogEvent(LogEventTypeEnum.Status, logMessage);
                }

                var dtmJob = new DisposeUnusedDtmsJob(minDtmCount);
                var applicantDtmList = CloneDtmContainerList();
                // Applies the exclusion list to the candidates so that listed ids are disposed
                // last and in the given order.
                Utility.ExcludeDtmsFromDisposal(applicantDtmList, exclusionList);
                dtmJob.Execute(applicantDtmList, force);

                logMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DTMContainerMng014, DtmContainerCount);
                LogEvent(LogEventTypeEnum.Status, logMessage);
            }
            finally
            {
                TryDisposingUnusedDtms.Reset();
            }
        }

        /// <summary>
        /// Sets a DTM online that is represented by the passed instance id. Calling this method is only possible when the DTM container represents a gateway or a CommServer.
        /// </summary>
        /// <param name="dtmId">The id of the DTM instance that represents a gateway or a CommServer.</param>
        /// <param name="port">The channel container that is used for going online.</param>
        /// <param name="connectMode">New connect mode, <see cref="ConnectMode.OfflineProject"/> not allowed.</param>
        /// <param name="deviceTypeCheckMode">Defines the behavior of the DTM device type check.</param>
        public void SetDtmOnline(Guid dtmId, ICommChannelContainer port, ConnectMode connectMode, DeviceTypeCheckMode deviceTypeCheckMode)
        {
            LoadDtmAndExecute(dtmId, tc => tc.GoOnline(port, connectMode, deviceTypeCheckMode));
        }

        /// <summary>
        /// Sets a DTM online that is represented by the passed instance id. Calling this method is only possible when the DTM container represents a gateway or a CommServer.
        /// </summary>
        /// <param name="dtmId">The id of the DTM instance that represents a gateway or a CommServer.</param>
        /// <param name="offlineComment">New connect mode, that is <see cref="ConnectMode.OfflineProject"/>.</param>
        public void SetDtmOffline(Guid dtmId, bool offlineComment)
        {
            LoadDtmAndExecute(dtmId, tc => tc.GoOffline(offlineComment, true));
        }

        /// <summary>
        /// Checks if a particular DTM is considered to be busy at the moment.
        /// </summary>
        /// <param name="dtmId">The id of the DTM instance.</param>
        /// <returns>True if the DTM is busy, false if it is not busy.</returns>
        public bool IsDtmBusy(Guid dtmId)
        {
            bool? isBusy = null;
            TryGetDtmAndExecute(dtmId, tc => isBusy = tc.IsBusy);
            // A container that is not running counts as not busy.
            return isBusy ?? false;
        }

        /// <summary>
        /// Sets the tag of a particular DTM container.
        /// </summary>
        /// <param name="dtmId">The id of the DTM instance.</param>
        public void SetSystemGuiLabel(Guid dtmId)
        {
            try
            {
                // Modules raise DTMNotInstalledException here; it is ignored because the label
                // applies only to adapters.
                LoadDtmAndExecute(dtmId, tc => tc.SetSystemGuiLabel());
            }
            catch (DTMNotInstalledException)
            {
                // the set system gui label works only for adapters, but it won't be executed on modules and can't be easily avoided.
            }
        }

        /// <summary>
        /// Loads a DTM container for an existing DTM instance.
        ///  The DTM instance id tells the DTM container which DTM to load.
        /// </summary>
        /// <param name="dtmInstanceId">The id of the DTM instance.</param>
        /// <returns>A <see cref="DtmContainerHolder"/>.</returns>
        public DtmContainerHolder LoadDtmForGettingParent(Guid dtmInstanceId)
        {
            // The container only serves parent lookups, and unlike LoadDtm no idle containers are
            // freed and no protocols are initialised.
            var startArgs = CreateStartContainerArgsFor(dtmInstanceId, true);
            return lifeTimeManager.StartDtm(startArgs);
        }

        /// <summary>
        /// The queue is stopped before disposal so no callbacks run afterwards; fields are set to
        /// null to make a second call harmless.
        /// </summary>
        private void Release()
        {
            if (callbackQueue != null)
            {
                callbackQueue.Stop();
                callbackQueue.Dispose();
                callbackQueue = null;
            }

            if (childDtmEventDispatcher != null)
            {
                ((IDisposable)childDtmEventDispatcher).Dispose();
                childDtmEventDispatcher = null;
            }

            ((IDisposable)IocContainer).Dispose();
        }

        /// <summary>
        /// Closes all open user interfaces of all running DTMs.
        /// </summary>
        /// <param name="force">Should the close operation be forced (even in the presence of busy DTMs)?</param>
        public void CloseAllOpenUserInterfacesOfAllDtms(bool force)
        {
            // Avoid changing the DTM collection while GUI is closing.
            foreach (var dtmContainerFdt3 in CloneDtmContainerList())
            {
                dtmContainerFdt3.CloseAllGuis(isTopLevelGuiCloseRequest: true, force: force);
            }
        }

        /// <summary>
        /// Gets all go offline for all DTMs.
        /// </summary>
        /// <param name="force">If set to true no Exceptions will be thrown in cases where a DTM request cannot be executed.</param>
        private void GetAllDtmsOffline(bool force)
        {
            var topology = project.Topology;

            // Avoid changing the DTM collection while GO OFFLINE is performed. 
            foreach (var dtmContainerFdt3 in CloneDtmContainerList())
            {
                // Only containers at least configured are taken offline, because the check
                // compares enum values by order.
                if (dtmContainerFdt3.DTMState >= ERuntimeState.Configured)
                {
                    topology.SetDtmOffline(dtmContainerFdt3.DtmId, force);
                }
            }
        }

        /// <summary>
        /// Copies the handler first so an unsubscribe between check and call cannot make it null.
        /// </summary>
        private void SendProgress(ProgressEventArgs.ProgressType type, int percent, string statusText, bool dtmSpecific)
        {
            var progressEventHandler = Progress;
            if (progressEventHandler == null)
            {
                // Avoid creating  ProgressEventArgs instance during massive progress events (enumeration of DTMs, animation of a splash screen etc.).
                return;
            }

            var e = new ProgressEventArgs(type, percent, statusText, dtmSpecific);
            progressEventHandler(this, e);
        }

        internal List<IDtmContainerFdt3> CloneDtmContainerList()
        {
            return lifeTimeManager.CloneDtmContainerList().Cast<IDtmContainerFdt3>().ToList();
        }

        /// <summary>
        /// Creates a <see cref="StartDtmContainerArgs"/> instance for start of an existing DTM instance.
        /// </summary>
        /// <param name="dtmInstanceId">The id of the DTM instance.</param>
        /// <param name="onlyGetTopologyInformation">Tells if the new container instance supports only parent getter method calls.</param>
        /// <returns>A <see cref="StartDtmContainerArgs"/> instance.</returns>
        private StartDtmContainerArgs CreateStartContainerArgsFor(Guid dtmInstanceId, bool onlyGetTopologyInformation)
        {
            DtmListItemBase dtmItem;

            try
            {
                // A missing id surfaces as ArgumentOutOfRangeException from the list and is turned
                // into InvalidOperationException.
                dtmItem = (DtmListItemBase)project.DTMs[GuidConverter.GuidToString(dtmInstanceId)];
            }
            catch (ArgumentOutOfRangeException)
            {
                throw new InvalidOperationException(DtmRuntimeFdt3Resources.ErrorNoRuntimeInfosInFormatWriter);
            }

            IDtmData dtmData = dtmItem.DtmData;
            var evaluatedIdMapping = EvaluateIdMapping(dtmData.ChildIdMapping);
            return new StartDtmContainerArgs(dtmData, true, false, evaluatedIdMapping, onlyGetTopologyInformation);
        }

        /// <summary>
        /// Fills the dictionary keys and values of TopologyNodes with TAG, DtmType and parent info from their DtmSystemTag.
        /// </summary>
        /// <param name="idMapping">A child ID mapping from <see cref="DtmData"/>.</param>
        /// <returns>A dictionary of mapped to original <see cref="TopologyNode"/>s.</returns>
        private Dictionary<TopologyNode, TopologyNode> EvaluateIdMapping(Dictionary<TopologyNode, TopologyNode> idMapping)
        {
            // A DTM without child mappings yields null, and the start arguments receive null.
            if (idMapping == null)
            {
                return null;
            }

            var runtimeDtmList = project.RuntimeDtmList;
            foreach (var keyValuePair in idMapping)
            {
                // Each mapping entry is resolved from the current project via the system tag of
                // its value.
                Guid dtmSystemTag = keyValuePair.Value.DtmSystemTag;
                TypeInfo dtmType = IocContainer.Resolve<IDtmInteropManagerFdt3>(true).GetFdt3TypeInfo(dtmSystemTag);
                string dtmTag = runtimeDtmList[dtmSystemTag].TAG;

                var mappingNode = new ChannelReference();
                var newParentNode = project.RuntimeTopology.FindNode(dtmSystemTag);
                // Only the first parent is used; First throws if the node has none.
                var newCommLinkParentNode = newParentNode.ParentNodes.First();
                mappingNode.DtmSystemTag = newCommLinkParentNode.SystemTag;
                mappingNode.ChannelId = newParentNode.GetCommChannelID(newCommLinkParentNode.NodeID);

                // Keys and values are changed in place, and both get the same ChannelReference
                // instance.
                var key = keyValuePair.Key;
                key.DtmSystemGuiLabel = dtmTag;
                key.DtmType = dtmType;
                key.ParentInfo = mappingNode;

                var value = keyValuePair.Value;
                value.DtmSystemGuiLabel = dtmTag;
                value.DtmType = dtmType;
                value.ParentInfo = mappingNode;
            }

            return idMapping;
        }

        /// <summary>
        /// Gets a boolean value that specifies if a DTM has a valid persistent data object.
        /// </summary>
        /// <param name="dtmData">A DTM data object.</param>
        /// <returns>True if the DTM has a persistent data object.</returns>
        private bool HasDtmData(IDtmData dtmData)
        {
            if (dtmData == null || dtmData.PersistentData == null)
            {
                return false;
            }

            // Persistent data with an empty format id does not count as data.
            return dtmData.PersistentData.FormatId != Guid.Empty;
        }

        /// <summary>
        /// Matches the WaitCallback signature; the state argument is unused.
        /// </summary>
        private void CheckUnusedDtms(object _)
        {
            DisposeUnusedDtms(false);
        }
        #endregion
    }
}
