/*
 * Manages the DTM containers of one runtime project. It starts, looks up, runs actions against and
 * shuts down containers through a lifetime manager resolved from its own copy of the IoC
 * container. Before starting or loading a DTM it runs an unused-DTM removal pass, which only does
 * work once the running count exceeds a configured threshold; an interlocked flag makes
 * overlapping calls return at once. The load-and-execute helpers wrap each lookup in a using
 * block, so the holder is released when the action returns. Full shutdown closes GUIs, takes DTMs
 * offline, removes unused ones, disposes the rest while reporting percent progress, and then tears
 * down the callback queue, child event dispatcher and container.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.DtmInterop;
using MelmeNix.DtmInterop.FdtAdapter;
using MelmeNix.DtmInterop.Interfaces;
using DtmStates = MelmeNix.Runtime.DTMStateEnum;
using ITopology = MelmeNix.Runtime.ITopology;
using MelmeNix.DtmRuntime.Actions;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt2.Project.Ui;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using FdtDtm = Fdt.Dtm;

#nullable enable

namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    /// <summary>
    /// Acts as its own container factory, container environment and base aspects inside a private
    /// IoC container copy, and delegates container bookkeeping to the lifetime manager.
    /// </summary>
    internal class DtmContainerManagerFdt2 : BaseAspectsFdt2, IDtmContainerManagerFdt2
    {
        private readonly IDtmLifeTimeManager m_DtmLifeTimeManager;
        /// <summary>
        /// Running-container count above which a removal pass actually disposes unused DTMs; read
        /// once from settings with a default of 20.
        /// </summary>
        private readonly int m_MaxDtmInstancesBeforeGarbageCollection;
        /// <summary>
        /// Makes DisposeRequest return immediately while another full shutdown is running.
        /// </summary>
        private readonly InterlockedFlag m_DisposeInProgress;
        /// <summary>
        /// Makes DisposeUnusedDtms return immediately while another removal pass is running, for
        /// example one queued from the memory-optimization handler.
        /// </summary>
        private readonly InterlockedFlag m_RemoveUnusedDtmInProgress;
        private readonly IDtmRuntimeProject m_RuntimeFrameProject;
        private readonly IEnvironment m_RuntimeEnvironment;
        /// <summary>
        /// Nullable because DisposeContainerManager stops, disposes and clears it.
        /// </summary>
        private CallbackQueue? m_CallbackQueue;
        /// <summary>
        /// Created lazily by the ChildDtmEventDispatcher getter and cleared again on
        /// container-manager disposal.
        /// </summary>
        private IChildDtmEventDispatcher? m_ChildDtmEventDispatcher;
        /// <summary>
        /// Set when a removal pass was skipped because the lifetime controller could not collect
        /// unused DTMs, and cleared when a pass starts; the memory-optimization handler uses it to
        /// retry later.
        /// </summary>
        private Boolean m_DtmRemovalCanceled;
        /// <summary>
        /// Backing delegate for the Progress event, updated lock-free by the accessors and read
        /// once per notification.
        /// </summary>
        private ProgressEventHandler? m_ProgressNotifications;

        public DtmContainerManagerFdt2(
            IBaseAspects baseAspects, IDtmRuntimeProject dtmRuntimeProject,
            IEnvironment environment)
            : base(baseAspects)
        {
            this.m_RuntimeFrameProject = dtmRuntimeProject;
            this.m_RuntimeEnvironment = environment;
            // Registered in the incoming container before it is copied, so the outer container can
            // resolve this manager while the registrations below stay private to the copy.
            this.IocContainer.RegisterInstance<IDtmContainerManagerFdt2>(this);
            this.IocContainer = this.IocContainer.CreateCopy();
            this.IocContainer.RegisterInstance<IBaseAspects>( this);
            this.IocContainer.RegisterInstance<IDtmContainerFactory>(this );
            this.IocContainer.RegisterInstance<IDtmContainerEnvironmentFdt2>( this);
            // Resolved only after the registrations above, so the lifetime manager is created
            // against the copy in which this instance is the container factory and environment.
            this.m_DtmLifeTimeManager = this.IocContainer.Resolve<IDtmLifeTimeManager>(true);
            // Routes container events from the project's runtime DTM list to the lifetime manager.
            dtmRuntimeProject.RuntimeDtmList.RegisterForDtmContainerEvents(
                this.m_DtmLifeTimeManager.DtmEvents);
            this.m_DisposeInProgress = new InterlockedFlag();
            this.m_RemoveUnusedDtmInProgress = new InterlockedFlag();
            this.m_DtmRemovalCanceled = false;
            this.m_CallbackQueue = new CallbackQueue();
            // The queue starts here and runs until DisposeContainerManager stops it.
            this.m_CallbackQueue.Start(GlobalObjectNameProvider.JobService);
            // With the default of 20, removal only does work once 21 or more containers are
            // running.
            this.m_MaxDtmInstancesBeforeGarbageCollection = this.Settings.GetSetting(
                SettingKeys.MaxDtmInstancesBeforeGarbageCollection, 20);
            // Registered with replace set to true, so this local UI host overrides any IUiHost
            // inherited from the copied container.
            LocalUiHost localUiHost = new LocalUiHost(this.m_RuntimeEnvironment );
            this.IocContainer.RegisterInstance<IUiHost>(localUiHost, true);

            // When memory optimization is switched on after a skipped removal pass, a pass is
            // queued on the thread pool so the event raiser is not blocked by DTM disposal.
            dtmRuntimeProject.DtmLifeTimeController.MemoryOptimizationSettingChanged += (sender, isActive) =>
            {
                if( this.m_DtmRemovalCanceled & isActive )
                {
#pragma warning disable VSTHRD101 // Avoid unsupported async delegates
                    ThreadPool.QueueUserWorkItem( queue =>
                    {
                        // Start removal thread when the memory optimization is activated.
                        this.DisposeUnusedDtms( false );
                    });
#pragma warning restore VSTHRD101 // Avoid unsupported async delegates
                }
            };
        }


        #region IDtmContainerManagerFdt2 Members

        /// <summary>
        /// Add and remove use a compare-and-swap loop instead of a lock, so handlers can subscribe
        /// from any thread while shutdown raises the event.
        /// </summary>
        public event ProgressEventHandler? Progress
        {
            add
            {
                ProgressEventHandler? initHandler = this.m_ProgressNotifications;
                ProgressEventHandler? comparand, temp;
                do
                {
                    comparand = initHandler;
                    // Combine builds a new delegate; if another thread changed the field since it
                    // was read, CompareExchange returns the other value and the loop retries with
                    // it.
                    temp = (ProgressEventHandler?)Delegate.Combine( comparand, value );
                    initHandler =
                        Interlocked.CompareExchange( ref this.m_ProgressNotifications, temp, comparand );
                }
                while( initHandler != comparand );
            }
            remove
            {
                ProgressEventHandler? initHandler = this.m_ProgressNotifications;
                ProgressEventHandler? comparand, temp;
                do
                {
                    comparand = initHandler;
                    // Same retry loop as add, with Delegate.Remove producing the new invocation
                    // list.
                    temp = (ProgressEventHandler?)Delegate.Remove( comparand, value );
                    initHandler =
                        Interlocked.CompareExchange( ref this.m_ProgressNotifications, temp, comparand );
                }
                while( initHandler != comparand );
            }
        }

        public Int32 DtmContainerCount => this.m_DtmLifeTimeManager.RunningDtmCount;

        public Boolean HasRunningDtm => this.m_DtmLifeTimeManager.HasRunningDtm;

        public ICallbackQueue CallbackQueue => this.m_CallbackQueue!;

        public IDtmContainer CreateDtmContainer(StartDtmContainerArgs args, IDtmLifeTimeCallback callback)
        {
            return new DtmContainerFdt2( this, callback, args );
        }

        public DtmContainerHolder StartNewDtm(IDtmData? dtmData , Boolean forceCreation = false)
        {
            // Runs a removal pass before adding another instance, so the running count stays near
            // the threshold.
            this.DisposeUnusedDtms( false );

            // Keeps the new DTM online only when creation is not forced and the data has
            // persistent data with a non-empty format id; with forceCreation true it is always
            // false.
            Boolean keepDtmOnline = !forceCreation && this.ObjectIsValid(dtmData);
            StartDtmContainerArgs args = new StartDtmContainerArgs(dtmData, keepDtmOnline, false, null, false);
            return this.m_DtmLifeTimeManager.StartDtm(args);
        }

        /// <summary>
        /// No removal pass runs here, unlike StartNewDtm; the import mapping is converted to FDT
        /// 2.0 nodes before the start arguments are built.
        /// </summary>
        public DtmContainerHolder CreateDtmFromImportData(IDtmData? dtmData, Dictionary<TopologyNode,TopologyNode> importDataNodeMapping)
        {
            StartDtmContainerArgs args = new StartDtmContainerArgs(
                dtmData,
                true,
                true,
                InternalFactoryFdt2.CreateFdt2Nodes(importDataNodeMapping),
                false );

            return this.m_DtmLifeTimeManager.StartDtm(args);
        }

        public DtmContainerHolder LoadDtm(Guid dtmId)
        {
            // An already running container is returned as is, without rebuilding start arguments
            // or reinitializing protocols.
            DtmContainerHolder? ret = this.m_DtmLifeTimeManager.TryGetDtm(dtmId);
            if( ret != null )
            {
                this.DisposeUnusedDtms( false );
                return ret;
            }

            this.DisposeUnusedDtms( false );
            // Fails with InvalidOperationException when the id is not in the project's DTM list.
            StartDtmContainerArgs args = this.CreateArgsForDtm(dtmId, false);

            ret = this.m_DtmLifeTimeManager.StartDtm(args);

            try
            {
                this.m_RuntimeFrameProject.RuntimeTopology.InitializeActiveProtocolsOfDtmContainer(
                    ret.DtmContainer );
            }
            catch( Exception )
            {
                // Releasing the holder before rethrowing keeps a failed protocol initialization
                // from leaving a reference to the new container.
                ret.Dispose();
                throw;
            }

            return ret;
        }

        public DtmContainerHolder? TryGetDtmContainer(Guid dtmId)
        {
            return this.m_DtmLifeTimeManager.TryGetDtm(dtmId);
        }

        public void LoadDtmAndExecute(Guid dtmId, Action<IDtmContainerFdt2> action)
        {
            // The holder is disposed when the action returns or throws, so the container cannot be
            // kept by the caller past this call.
            using( DtmContainerHolder containerHolder = this.LoadDtm( dtmId ) )
            {
                action( (IDtmContainerFdt2) containerHolder.DtmContainer );
            }
        }

        /// <summary>
        /// Same as the action overload, but wraps the callback's return value in a FuncResult.
        /// </summary>
        public FuncResult<TResult> LoadDtmAndExecute<TResult>(Guid dtmId, Func<IDtmContainerFdt2,TResult> callback)
        {
            using( DtmContainerHolder containerHolder = this.LoadDtm( dtmId )  )
            {
                TResult result = callback( (IDtmContainerFdt2) containerHolder.DtmContainer );
                return new FuncResult<TResult>( result );
            }
        }

        public void TryGetDtmAndExecute(Guid dtmId, Action<IDtmContainerFdt2> action, Action? actionIfNoDtm = null)
        {
            // A using block accepts a null holder, so the no-DTM branch needs no separate disposal
            // handling.
            using( DtmContainerHolder? containerHolder = this.TryGetDtmContainer(dtmId) )
            {
                if( containerHolder != null )
                {
                    action( (IDtmContainerFdt2) containerHolder.DtmContainer );
                }
                else
                {
                    actionIfNoDtm?.Invoke();
                }
            }
        }

        /// <summary>
        /// Does not load the DTM, so it returns false for any DTM that is not currently running.
        /// </summary>
        public Boolean IsDtmActive(Guid dtmId)
        {
            Boolean isActive = false;
            this.TryGetDtmAndExecute(dtmId, d => isActive = d.IsActive);
            return isActive;
        }

        public void ChangeCulture(CultureInfo cultureInfo)
        {
            this.IocContainer.Resolve<IObjectLoader>(true).ChangeCulture( cultureInfo );
        }

        public void DisposeRequest(Boolean forFrameApplication)
        {
            // A second call during a running shutdown returns without waiting for the first to
            // finish.
            if( this.m_DisposeInProgress.CheckAndSet() )
            {
                return;
            }

            try
            {
                // DTMs are disposed before the callback queue, dispatcher and IoC container they
                // may still use.
                this.DisposeAllDtms(forFrameApplication);
                this.DisposeContainerManager();
            }
            finally
            {
                // Reset in finally so a later request can run again even after an exception.
                this.m_DisposeInProgress.Reset();
            }
        }

        public void DisposeDtm(Guid dtmId, Boolean disposalScripted, Boolean forFrameApplication)
        {
            DtmContainerHolder? containerHolder = TryGetDtmContainer(dtmId);
            if( containerHolder != null )
            {
                // The container reference is taken before the holder is released because the
                // disposal request is sent to it afterwards.
                IDtmContainerFdt2 containerFdt2 = (IDtmContainerFdt2)containerHolder.DtmContainer ;
                // Container holder must be disposed first !!
                containerHolder.Dispose();
                containerFdt2.DisposeRequest(disposalScripted);
            }
        }

        public void DisposeAllDtms(Boolean forFrameApplication)
        {
            Int32 totalCount = this.DtmContainerCount;
            // Format text with the device type name and tag placeholders, used as the progress
            // context for each disposed DTM.
            string closeDtmContainer003Text = DtmRuntimeFdt2Resources.DTMContainerMng009;

            // With no running containers it returns before logging or reporting any progress.
            if( this.DtmContainerCount <= 0 )
            {
                return;
            }

            this.LogEvent( LogEventTypeEnum.InformationDebugMessage,
                DtmRuntimeFdt2Resources.ShutdownOfAllFDT2DtmsStarted);

            try
            {
                // Notify percent value
                this.NotifyProgress( ProgressEventArgs.ProgressType.Percent, 0, String.Empty );

                // First close all open gui's as this lets dtm's send msgs to hosts still connected
                this.CloseAllOpenUserInterfacesOfAllDtms( forFrameApplication );
                this.NotifyProgress(ProgressEventArgs.ProgressType.Percent, 10, String.Empty);

                // Then tell topology that all dtm's are going offline, this runs the dtm offline
                // protocols and informs hosts that connection to dtm is lost
                this.SetAllDtmsOffline( forFrameApplication );
                this.NotifyProgress(ProgressEventArgs.ProgressType.Percent, 20, String.Empty);

                // Remove all dtm's that are not needed, to minimize the amount of dtms to shutdown
                this.DisposeUnusedDtms( true, null );
                // Progress from here on maps the share of disposed containers onto 30 to 100
                // percent; for example, 10 running at start and 6 left after the removal pass
                // gives 4 * 70 / 10 + 30 = 58.
                Int32 disposedDtmCount = totalCount - this.DtmContainerCount;
                Int32 percentValue = 30;
                if (totalCount != 0)
                {
                    percentValue = ((int)(disposedDtmCount * 70d / totalCount)) + 30;
                }

                // Notify percent value
                this.NotifyProgress( ProgressEventArgs.ProgressType.Percent, percentValue, String.Empty );

                // Now tell all dtm's to shut down
                foreach( IDtmContainerFdt2 containerHolder in this.CloneDtmContainerList() )
                {
                    // Built before DisposeRequest so the name and tag are read while the container
                    // is still alive.
                    String notificationContext = String.Format( CultureInfo.InvariantCulture,
                        closeDtmContainer003Text,
                        containerHolder.DtmDeviceTypeInfo.Name,
                        containerHolder.DtmTag );
                    try
                    {
                        containerHolder.DisposeRequest( forFrameApplication );
                    }
                    catch( Exception ex )
                    {
                        // Outside frame application exit one failing DTM aborts the loop; at exit
                        // the error is logged and the remaining DTMs are still disposed.
                        if( !forFrameApplication )
                        {
                            throw;
                        }

                        // swallow the exception(s) by dtm hosting app exit, just log it
                        this.LogEvent( LogEventTypeEnum.LogicalErrorMessage,
                            DtmRuntimeFdt2Resources.DTMContainerMng011, ex );
                    }

                    // Notify the disposal of dtm
                    Int32 disposalPercentValue = percentValue;
                    if( totalCount != 0 )
                    {
                        // Continuing the example above, the fifth disposal reports 65 percent and
                        // the tenth reports 100.
                        disposedDtmCount++;
                        disposalPercentValue = ((int)(disposedDtmCount * 70d / totalCount)) + 30;
                    }
                    this.NotifyProgress( ProgressEventArgs.ProgressType.Percent,
                        disposalPercentValue, notificationContext );
                }
            }
            catch( Exception ex )
            {
                // Errors from closing GUIs, going offline or the removal pass are only swallowed
                // at frame application exit.
                if( !forFrameApplication )
                {
                    throw;
                }

                // swallow the exception(s) by dtm hosting app exit, just log it
                this.LogEvent( LogEventTypeEnum.LogicalErrorMessage, DtmRuntimeFdt2Resources.DTMContainerMng003, ex );
            }
            finally
            {
                // Notify end of operation
                this.NotifyProgress( ProgressEventArgs.ProgressType.Percent, 100, String.Empty );
            }

            this.LogEvent( LogEventTypeEnum.InformationDebugMessage, DtmRuntimeFdt2Resources.DTMContainerMng002 );
        }

        public void DisposeUnusedDtms(Boolean forFrameApplication,
            IReadOnlyList<String>? removalCancelCriteria = null)
        {
            // This Container Manager only allows unused Dtm disposal when dtm lifetime
            // controller has been activated at frame startup.
            if( !this.m_RuntimeFrameProject.DtmLifeTimeController.CouldCollectUnusedDtms )
            {
                // Recording the skip lets the memory-optimization handler start a pass once
                // collection becomes possible.
                this.m_DtmRemovalCanceled = true;
                return;
            }

            if( this.m_RemoveUnusedDtmInProgress.CheckAndSet() )
            {
                return;
            }

            try
            {
                this.m_DtmRemovalCanceled = false;

                // For example, with the default threshold of 20, a count of 21 requires removal
                // and a count of 20 does not.
                Boolean removeUnusedDtmsRequired =
                    this.DtmContainerCount > this.m_MaxDtmInstancesBeforeGarbageCollection;
                // At frame application exit a pass runs even below the threshold, so all unused
                // DTMs are removed before shutdown.
                if( !removeUnusedDtmsRequired && !forFrameApplication )
                {
                    return;
                }

                if( removeUnusedDtmsRequired )
                {
                    String logMessage = String.Format( CultureInfo.InvariantCulture,
                        DtmRuntimeFdt2Resources.DTMContainerMng013,
                        this.m_MaxDtmInstancesBeforeGarbageCollection,
                        this.DtmContainerCount );
                    this.LogEvent( LogEventTypeEnum.InformationDebugMessage, logMessage );
                }

                // The job receives the threshold as well as the list, so it can use it when
                // choosing which containers to dispose.
                DisposeUnusedDtmsJob removeDtmJob =
                    new DisposeUnusedDtmsJob( this.m_MaxDtmInstancesBeforeGarbageCollection );

                List<IDtmContainerFdt2> dtmContainerList = this.CloneDtmContainerList();

                // Containers matching the cancel criteria are taken out of the cloned list, so the
                // job never sees them; a null criteria list is passed through as is.
                MelmeNix.Runtime.Utilities.Utility.ExcludeDtmsFromDisposal<IDtmContainerFdt2>(
                    dtmContainerList, removalCancelCriteria );

                removeDtmJob.Execute( dtmContainerList, forFrameApplication );

                String message = String.Format( CultureInfo.InvariantCulture,
                    DtmRuntimeFdt2Resources.DTMContainerMng014, this.DtmContainerCount );
                this.LogEvent( LogEventTypeEnum.InformationDebugMessage, message);
            }
            finally
            {
                // Reset in finally so an exception in the job does not block later passes.
                this.m_RemoveUnusedDtmInProgress.Reset();
            }
        }

        public void SetDtmOnline(Guid dtmId, ICommChannelContainer? communication,
            ConnectMode connectMode, DeviceTypeCheckMode deviceTypeCheck)
        {
            // Loads the DTM if it is not running and maps the runtime connect mode onto the FDT
            // connect mode enum.
            this.LoadDtmAndExecute( dtmId,
                ( dtm ) => dtm.GoOnline( communication, DataMapper.MapValue<FdtDtm.ConnectMode>( connectMode )));
        }

        public void SetDtmOffline(Guid dtmId, Boolean toBeDestroyed)
        {
            // The second argument passed to GoOffline is always true here.
            this.LoadDtmAndExecute( dtmId, ( dtm ) => dtm.GoOffline( toBeDestroyed, true ) );
        }

        public Boolean IsDtmBusy(Guid dtmId)
        {
            Boolean? isActive = null;
            this.TryGetDtmAndExecute( dtmId, ( dtm ) => isActive = dtm.IsBusy);
            // A DTM that is not running yields null, which is reported as not busy.
            return isActive ?? false;
        }

        public void SetSystemGuiLabel(Guid dtmId)
        {
            try
            {
                // Only a missing DTM installation is ignored; any other exception from loading or
                // labelling propagates.
                this.LoadDtmAndExecute(dtmId, (dtm) => dtm.SetSystemGuiLabel());
            }
            catch( DTMNotInstalledException )
            {
            }
        }

        /// <summary>
        /// Unlike LoadDtm, it starts a new container without a removal pass, an existing-container
        /// lookup or protocol initialization, and asks for it to be online.
        /// </summary>
        public DtmContainerHolder LoadDtmForGettingParent(Guid dtmToBeLoaded)
        {
            StartDtmContainerArgs args = this.CreateArgsForDtm( dtmToBeLoaded, true);
            return this.m_DtmLifeTimeManager.StartDtm( args );
        }

        #endregion

        #region IDtmContainerEnvironmentFdt2 Members

        public IEnvironment Environment => this.m_RuntimeEnvironment;

        public IDtmRuntimeProject FrameProject => this.m_RuntimeFrameProject;

        public IChildDtmEventDispatcher ChildDtmEventDispatcher
        {
            get
            {
                // Created on first access; after DisposeContainerManager clears it, the next
                // access creates a new dispatcher.
                return this.m_ChildDtmEventDispatcher ??=
                    new ChildDtmEventDispatcher( this, GlobalObjectNameProvider.ChildDtmService );
            }
        }

        #endregion

        #region Private Members


        private void DisposeContainerManager()
        {
            if( this.m_CallbackQueue != null )
            {
                // Stopped before it is disposed, then cleared so a repeated call skips it.
                this.m_CallbackQueue.Stop();
                this.m_CallbackQueue.Dispose();
                this.m_CallbackQueue = null;
            }

            if( this.m_ChildDtmEventDispatcher != null )
            {
                this.m_ChildDtmEventDispatcher.Dispose();
                this.m_ChildDtmEventDispatcher = null;
            }

            // Disposes the private copy created in the constructor, not the container that was
            // passed in.
            this.IocContainer.Dispose();
        }

        public void CloseAllOpenUserInterfacesOfAllDtms(Boolean forFrameApplication)
        {
            // Iterates over a copy so that containers closing or disposing during the loop cannot
            // alter the enumeration.
            foreach( IDtmContainerFdt2 containerHolder in this.CloneDtmContainerList() )
            {
                containerHolder.CloseAllGuis(true, forFrameApplication);
            }
        }

        private void SetAllDtmsOffline( Boolean forFrameApplication )
        {
            ITopology topology = this.m_RuntimeFrameProject.Topology;
            foreach( IDtmContainerFdt2 containerHolder in this.CloneDtmContainerList() )
            {
                // Relies on the state enum ordering: every state at or above Online is taken
                // offline through the topology, the rest are skipped.
                if( containerHolder.DTMState >= DtmStates.Online )
                {
                    topology.SetDtmOffline( containerHolder.DtmId, forFrameApplication );
                }
            }
        }

        private void NotifyProgress( ProgressEventArgs.ProgressType type, Int32 value, String context, Boolean domainAccess = true)
        {
            // Reading the delegate once avoids a race where the last handler is removed between
            // the null check and the call.
            ProgressEventHandler? notifications = this.m_ProgressNotifications;
            if( null == notifications )
            {
                return;
            }
            ProgressEventArgs e = new ProgressEventArgs( type, value, context, domainAccess );
            notifications( this, e );
        }

        internal List<IDtmContainerFdt2> CloneDtmContainerList()
        {
            // Each element is cast to IDtmContainerFdt2; one that does not implement it makes Cast
            // throw InvalidCastException.
            return this.m_DtmLifeTimeManager.CloneDtmContainerList().Cast<IDtmContainerFdt2>().ToList();
        }

        private StartDtmContainerArgs CreateArgsForDtm(Guid dtmId, Boolean dtmMustBeOnline)
        {
            DtmListItemBase item;
            try
            {
                // The project list is indexed by the string form of the GUID; an unknown id raises
                // ArgumentOutOfRangeException, which is turned into InvalidOperationException.
                item = (DtmListItemBase)this.m_RuntimeFrameProject.DTMs[
                    GuidConverter.GuidToString( dtmId )];
            }
            catch( ArgumentOutOfRangeException )
            {
                throw new InvalidOperationException("Dtm with Id " + dtmId + " is not part of the project. Instantiating a Dtm container for type check purpose is only possible for Dtm's that are available in project.");
            }

            IDtmData? dtmData = item.DtmData;
            Dictionary<TopologyNode, TopologyNode>? nodeMapping =
                this.CreateNodeMappingTable(InternalFactoryFdt2.Map(dtmData.ChildIdMapping));

            // The start arguments always keep the DTM online; only the must-be-online flag varies
            // between callers.
            return new StartDtmContainerArgs(dtmData, true, false, InternalFactoryFdt2.CreateFdt2Nodes(nodeMapping), dtmMustBeOnline);
        }

        /// <summary>
        /// Mutates the nodes of the given dictionary in place and returns the same instance; null
        /// in gives null out.
        /// </summary>
        private Dictionary<TopologyNode, TopologyNode>? CreateNodeMappingTable(Dictionary<TopologyNode, TopologyNode>? nodeMapping)
        {
            if( null != nodeMapping )
            {
                IDtmRuntimeDtmList dtmList = this.m_RuntimeFrameProject.RuntimeDtmList;
                foreach( KeyValuePair<TopologyNode, TopologyNode> kvp in nodeMapping )
                {
                    // Get the system guid of the Dtm (child)
                    Guid systemGuid = kvp.Value.DtmSystemTag;

                    // Get the type info of the dtm (ChildDeviceType)
                    TypeInfo typeInfo = base.IocContainer.Resolve<IDtmInteropManagerFdt2>(true).GetFdt2TypeInfo(
                        systemGuid );

                    // The child's tag from the runtime DTM list becomes the system GUI label of
                    // both nodes.
                    String systemGuiLabel = dtmList[systemGuid].TAG;

                    // Create channel reference for topology node
                    ChannelReference parentInfo = new ChannelReference();

                    IDtmRuntimeTopologyNode dtmNode = this.m_RuntimeFrameProject.RuntimeTopology.FindNode( systemGuid );
                    // Uses the first parent only; First throws InvalidOperationException when the
                    // node has no parent.
                    ITopologyNode parentDtm = dtmNode.ParentNodes.First();
                    parentInfo.DtmSystemTag = parentDtm.SystemTag;
                    // The channel id is the one that connects this child to that first parent.
                    parentInfo.ChannelId = dtmNode.GetCommChannelID( parentDtm.NodeID );

                    // Set some required specifics of the topology nodes, so they suffice the Fdt 2.0 topology node spec
                    TopologyNode parentTopoNode = kvp.Key;
                    // Key and value receive the same label, type and parent reference, both
                    // describing the child DTM.
                    parentTopoNode.DtmSystemGuiLabel = systemGuiLabel;
                    parentTopoNode.DtmType = typeInfo;
                    parentTopoNode.ParentInfo = parentInfo;

                    TopologyNode childTopoNode = kvp.Value;
                    childTopoNode.DtmSystemGuiLabel = systemGuiLabel;
                    childTopoNode.DtmType = typeInfo;
                    childTopoNode.ParentInfo = parentInfo;
                }
            }

            return nodeMapping;
        }

        private Boolean ObjectIsValid(IDtmData? dtm)
        {
            // For example, data whose persistent data has an empty format id is invalid, and so is
            // missing data or missing persistent data.
            if( dtm == null || dtm.PersistentData == null )
            {
                return false;
            }
            return (dtm.PersistentData.FormatId != Guid.Empty);
        }
        #endregion
    }
}
