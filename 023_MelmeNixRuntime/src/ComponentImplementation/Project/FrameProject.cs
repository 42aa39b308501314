/*
 * Manages one engineering project: its database record, its list of DTMs, their topology, the DTM
 * container manager and a shared catalog. The constructor gives the project its own copy of the
 * IoC container and forwards data and lock changes to the project events. Initialize must run
 * first, with the frame, user and environment, and it registers the project-scope factories.
 * Create or Open then builds the DTM list, the topology and the container manager, and Open also
 * loads every DTM and topology node while raising Opening progress. SaveProject commits through
 * the container manager, and DisposeRequest tears everything down. The Internal types hand out
 * reference-counted catalog proxies and hold delay-save requests on a DTM container and its
 * topology ancestors.
 */
namespace MelmeNix.Runtime.ComponentImplementation.Project
{
  using System;
  using System.Collections.Generic;
  using System.Globalization;
  using System.Linq;

  using MelmeNix.DtmInterop;
  using MelmeNix.DtmRuntime;
  using MelmeNix.DtmRuntime.Data;
  using MelmeNix.Runtime.Callbacks;
  using MelmeNix.Runtime.ComponentImplementation.Data;
  using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
  using MelmeNix.Runtime.Data;
  using MelmeNix.Runtime.Exceptions;
  using MelmeNix.Runtime.FdtVersioning;
  using MelmeNix.Runtime.FdtInterop;
  using MelmeNix.Runtime.Resources;
  using MelmeNix.Runtime.Utilities;
  using MelmeNix.Runtime.Utilities.Fdt3;

  /// <summary>
  /// <para>Implementation of the FrameProject class.</para>
  /// </summary>
  internal class FrameProject : BaseAspectsCore, IDtmRuntimeProject, IFrameProject
  {
    /// <summary>Creates a new instance of {FrameProject}.</summary>
    /// <param name="parent">A reference to the BaseAspects object.</param>
    /// <param name="id">The project instance ID</param>
    public FrameProject(IBaseAspects parent, String id)
      : base(parent)
    {
      this.AssignInstanceId(id);
      this.events = new FrameProjectEvents();
      // Resolved before the container is replaced on the next line, so the controller comes from
      // the container this project inherited from its parent.
      this.lifeTimeController = base.IocContainer.Resolve<IDtmLifeTimeController>(true);
      // The copy is assigned back to the base, so every registration below, and those made later
      // in Initialize and InitializeDtmList, lands in the project's own container rather than the
      // parent's.
      base.IocContainer = base.IocContainer.CreateCopy();
      base.IocContainer.RegisterInstance<IBaseAspects>(this, false);
      base.IocContainer.RegisterInstance<IDtmRuntimeProject>(this, false);

      // Registered by type with both constructor arguments set to this project, so each resolve
      // builds a bulk data manager bound to it.
      base.IocContainer.RegisterType(typeof(IDtmBulkDataManager), typeof(DtmBulkDataManager), new Object[] { this, this });

      // The project data starts without a database record; Create or Open attaches one later.
      this.AssignProjectData(new ProjectData(this));

      // Set for the duration of DisposeRequest so that a second call made while teardown is
      // running returns at once.
      this.interlock = new InterlockedFlag();

      // Attach our event handlers to the data.
      this.ProjectData.DataChanged += (sender, PropertyName) => this.events.OnDataChanged(sender);

      // Lock and unlock both raise OnLockChanged and differ only in the flag: true here, false in
      // ProjectDataUnlocked.
      this.ProjectData.Locked += (sender, LockInfo) => this.events.OnLockChanged(this, true, LockInfo);
      this.ProjectData.Unlocked += this.ProjectDataUnlocked;
    }


    #region IFrameProject Members

    /// <summary>Returns the IDTM collection for this frame project.</summary>
    public IDTMList DTMs
    {
      // The same DtmList backs both list properties; it is null until InitializeDtmList runs and
      // null again after DisposeRequest.
      get { return this.dtms; }
    }


    /// <summary>Returns the runtime DTM list for this frame project.</summary>
    public IDtmRuntimeDtmList RuntimeDtmList
    {
      get { return this.dtms; }
    }


    /// <summary>Returns the ITopology object for this frame project.</summary>
    public ITopology Topology
    {
      // Like the DTM list, the topology exists only between Create or Open and DisposeRequest.
      get { return this.topology; }
    }


    /// <summary>Returns the IDtmRuntimeTopology object for this frame project.</summary>
    public IDtmRuntimeTopology RuntimeTopology
    {
      get { return this.topology; }
    }


    /// <summary>Returns the user information for the current access mode.</summary>
    public UserInformation UserInfo
    {
      get { return this.UserInformation; }
    }


    /// <summary>Returns the current ProjectAccessMode</summary>
    public DataAccessModeEnum DataAccessMode
    {
      get
      {
        // ProjectData is set to null by DisposeAllProjectResources, so after teardown this reports
        // None instead of failing, and SaveProject then refuses to run.
        DataAccessModeEnum dataAccessMode = this.ProjectData == null
          ? DataAccessModeEnum.dtmDataAccessModeNone
          : this.ProjectData.Helper.AccessMode;
        return dataAccessMode;
      }
    }


    /// <summary>Returns the project name.</summary>
    public String ProjectName
    {
      get { return this.ProjectData.ProjectName; }
    }


    /// <summary>Returns the project ID.</summary>
    public String ProjectID
    {
      get { return this.ProjectData.ProjectId; }
    }


    /// <summary>Query to see if the project has an open transaction...</summary>
    public Boolean HasOpenTransaction
    {
      get { return this.ProjectData.HasOpenTransaction; }
    }


    /// <summary>Provides access to all custom attributes.</summary>
    public ICustomAttributes CustomAttributes
    {
      get
      {
        try
        {
          // Returns null once the project data has been disposed; any other failure is wrapped
          // with the FrameProject012 message.
          return this.ProjectData != null ? this.ProjectData.CustomAttributes : null;
        }
        catch (Exception exc)
        {
          throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.FrameProject012, exc);
        }
      }
    }


    /// <summary>Returns the events interface for the project.</summary>
    public IFrameProjectEvents Events
    {
      get { return this.events; }
    }


    /// <summary>
    /// Set once, from the constructor argument.
    /// </summary>
    public String InstanceId { get; private set; }

    private void AssignInstanceId(String instanceId)
    {
      this.InstanceId = instanceId;
    }
    #endregion


    /// <summary>
    /// Null before Create or Open and after DisposeRequest; DisposeRequest checks for null to
    /// decide whether there is anything to tear down.
    /// </summary>
    public IDtmContainerManager DtmContainerManager
    {
      get { return this.dtmManager; }
    }


    private void AssignDtmManager(IDtmContainerManager dtmManager)
    {
      this.dtmManager = dtmManager;
    }


    public Boolean FrameHasGui
    {
      // Reads the environment assigned in Initialize.
      get { return this.environment.EnvironmentGui != null; }
    }


    public IProjectData ProjectData { get; private set; }


    private void AssignProjectData(IProjectData projectData)
    {
      this.ProjectData = projectData;
    }


    internal Byte[] BackUp
    {
      get { return this.ProjectData.BackUp; }
    }


    internal IDtmRuntimeFrame RuntimeFrame { get; private set; }


    private void AssignRuntimeFrame(IDtmRuntimeFrame runtimeFrame)
    {
      this.RuntimeFrame = runtimeFrame;
    }


    #region IDtmRuntimeProject Members

    /// <summary>
    ///   <para>Access to the DTM lifetime controller.</para>
    ///   <para>The lifetime controller is used to find out the who is using a Dtm and who depends on this Dtm.</para>
    ///   <para>If no-one is using a Dtm and more than one of its metrices are unsatisfied, then we call this Dtm an abandoned child.</para>
    /// </summary>
    public IDtmLifeTimeController DtmLifeTimeController
    {
      // Resolved in the constructor from the inherited container and kept for the project's whole
      // life.
      get { return this.lifeTimeController; }
    }

    #endregion

    /// <summary>
    /// Saves all connected DTM to the database.
    /// </summary>
    /// <param name="saveAsVersion">Passed on to the DTM container manager when saving the DTMs.</param>
    /// <exception cref="InvalidDataAccessModeException">Thrown when the project has no data access mode.</exception>
    public void SaveProject(Boolean saveAsVersion)
    {
      // Validate the current access mode.
      if (this.DataAccessMode == DataAccessModeEnum.dtmDataAccessModeNone)
      {
        // No access mode means no record was opened or created, or the project has already been
        // disposed.
        throw new InvalidDataAccessModeException(this, FrameProjectResources.FrameProject011);
      }

      // Every save raises a 0% Committing event, per-DTM-type events from the callback below, and
      // then a final pair at 100%.
      this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Committing, string.Empty, 0, string.Empty, true);

      // The container manager must also implement the FDT1 extra interface; it returns the
      // collected DTM exception text and reports each DTM type name with the overall percentage.
      var exceptions = ((IDtmContainerManagerFdt1Extra)this.DtmContainerManager).SaveAllDtms(
        saveAsVersion,
        (dtmTypeName, overallProgress) =>
          this.RaiseProgressEvent(
            ProgressEventArgs.ProgressType.Committing, dtmTypeName, overallProgress, string.Empty, true));

      if (exceptions.Length > 0)
      {
        // The header text is inserted only when some error text exists, and a line break is
        // appended at the end of the builder.
        exceptions.Insert(0, FrameProjectResources.FrameProject008).AppendLine();
      }

      String exceptionsLog = exceptions.ToString();

      // The final 100% event is raised twice, first with within set to true and then to false;
      // opening and closing use the same pair.
      this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Committing, string.Empty, 100, exceptionsLog, true);
      this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Committing, string.Empty, 100, exceptionsLog, false);
    }


    /// <summary>Signals the imminent closure of a project</summary>
    public void DisposeRequest(Boolean forceClose)
    {
      // If the flag was already set, another DisposeRequest is running and this call does nothing.
      if (this.interlock.CheckAndSet())
      {
        return;
      }

      try
      {
        this.LogEvent(LogEventTypeEnum.Information, FrameProjectResources.FrameProject007);

        this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Closing, string.Empty, 0, string.Empty, true);

        // Without a container manager (Create or Open never ran, or a previous call already tore
        // down) only the progress events and log entries are produced.
        if (this.DtmContainerManager != null)
        {
          this.DtmContainerManager.DisposeRequest(forceClose);
          // The progress handler is detached only after the manager's DisposeRequest, so progress
          // it raises while closing still reaches project listeners.
          this.DtmContainerManager.Progress -= this.HandleDtmContainerManagerProgress;

          // Clearing the manager makes later DisposeRequest calls skip the teardown block.
          this.AssignDtmManager(null);

          Utility.ForceGcAndWait();
          // Resources are released in the order dtms, topology, catalog, project data, and then
          // the project's IoC container.
          this.DisposeAllProjectResources();

          // OnDisposed is raised only when a teardown actually happened.
          this.events.OnDisposed(this);
        }

        this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Closing, string.Empty, 100, string.Empty, true);
        this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Closing, string.Empty, 100, string.Empty, false);

        this.LogEvent(LogEventTypeEnum.Information, FrameProjectResources.FrameProject002);
      }
      finally
      {
        // Reset in finally so that an exception during teardown does not leave the flag set and
        // block later calls.
        this.interlock.Reset();
      }
    }


    public void ChangeCulture(CultureInfo culture)
    {
      // The culture is stored on the user information before the container manager is told, which
      // requires Create or Open to have run.
      this.UserInformation.Culture = culture ?? throw new ArgumentNullException($@"{nameof(culture)}");

      this.DtmContainerManager.ChangeCulture(culture);
    }

    /// <summary>FDT-frame-level call to initialize an empty project.</summary>
    public void Initialize(
      IDtmRuntimeFrame runtimeFrame,
      UserInformation userInformation,
      IEnvironment environment,
      ILogEventListener logEventListener)
    {
      if (runtimeFrame == null)
      {
        throw new ArgumentNullException($@"{nameof(runtimeFrame)}");
      }

      if (userInformation == null)
      {
        throw new ArgumentNullException($@"{nameof(userInformation)}");
      }

      if (environment == null)
      {
        throw new ArgumentNullException($@"{nameof(environment)}");
      }

      // Arguments are checked before anything is assigned, so a failed Initialize leaves the
      // project unchanged; logEventListener alone may be null, which disables event logging.
      this.AssignRuntimeFrame(runtimeFrame);
      this.environment = environment;

      //Open the given user context.
      this.UserInformation = userInformation;

      // Initialize objects that are useful to both one-shot and project access modes.
      this.catalogCache = new CatalogCache(this.RuntimeFrame, new EventLogger(this));

      // Initialize event logging for later use.
      this.EventLoggingAspect = logEventListener == null ? null : new EventLoggingAspect(logEventListener);

      // Setup runtime factories.
      if (!base.IocContainer.IsRegistered<IDtmRuntimeFactoryProjectScope>())
      {
        // Done once per container: if a project-scope factory is already registered, the existing
        // registration is kept.
        var factories = base.IocContainer.Resolve<IDtmRuntimeFactories>(true).CreateProjectScopeFactories(this, this);

        // One router serves both factory interfaces registered below.
        var router = new DtmRuntimeFactoryProjectScopeRouter(this, factories);

        base.IocContainer.RegisterInstance<IDtmRuntimeFactoryProjectScope>(router, true);
        base.IocContainer.RegisterInstance<IDtmContainerManagersFactory>(router, false);
        //IDtmContainerManager will assigned inside Open or Create method.
      }

      // Registers this project with the interop factory after its factories are in place.
      DtmInteropFactory.RegisterTypeInModule(this);
  }


    /// <summary>Internal call to create a new project.</summary>
    /// <remarks>The call to the second signature of the Create method has to pass a valid <see cref="IDBAdapter2"/> parameter.</remarks>
    public void Create(IDBAdapter2 database, String engineeringData)
    {
      if (database == null)
      {
        throw new ArgumentNullException($@"{nameof(database)}");
      }

      try
      {
        // Order matters: the record must exist before InitializeDtmList builds the list, topology
        // and manager, and Flush then writes the new project.
        this.ProjectData.CreateRecord(database, engineeringData);

        this.InitializeDtmList();

        this.SaveEngineeringData();
      }
      catch
      {
        // On any failure the new record is deleted and the database COM object released before the
        // exception is rethrown.
        if (this.ProjectData != null)
        {
          this.ProjectData.Delete();
        }

        ComObjectHelper.ReleaseComObject(database);
        throw;
      }
    }


    /// <summary>See <see cref="IDtmRuntimeProject.Open(IDBAdapter2, string, DataAccessModeEnum, out UserInformation[])"/>.</summary>
    public Boolean Open(IDBAdapter2 database, String engineeringData, DataAccessModeEnum dataAccessMode, out UserInformation[] lockInfo)
    {
      if (database == null)
      {
        throw new ArgumentNullException($@"{nameof(database)}");
      }

      try
      {
        // On a false result the method returns at once, without building the DTM list and without
        // releasing the database.
        Boolean success = this.ProjectData.OpenRecord(database, engineeringData, dataAccessMode, out lockInfo);

        if (!success)
        {
          return false;
        }

        this.InitializeDtmList();

        // The assembly cache is initialized before the DTMs are loaded on the next line.
        Fdt3NugetAssemblyCache.Initialize();

        this.LoadProjectWithEngineeringData();

        return true;
      }
      catch (FdtVersionDisabledException)
      {
        // A disabled-FDT-version failure propagates without releasing the database; every other
        // exception releases it first.
        throw;
      }
      catch
      {
        ComObjectHelper.ReleaseComObject(database);
        throw;
      }
    }


    /// <summary>
    ///   <para>Saves changes of non-db-backed objects, such as DTM instances, by flushing the project data.</para>
    /// </summary>
    public void SaveEngineeringData()
    {
      this.ProjectData.Flush();
    }


    public ICatalogProxy GetCatalogProxy()
    {
      // Each call returns a new proxy that adds one reference to the cached catalog, so the caller
      // owns it and should dispose it.
      return this.catalogCache.GetCatalogProxy();
    }

    #region Internal Members

    /// <summary>Used to log DTM events on the top event log.</summary>
    internal void LogDtmEvent(String dtmIdentification, LogEventTypeEnum logEventType,
      String eventId, params object[] values)
    {
      this.dtms.LogDtmEvent(dtmIdentification, logEventType, eventId, values);
    }

    #endregion
    
    /// <summary>Handles the Progress event from the topology object.</summary>
    protected virtual void HandleDtmTopologyProgress(object sender, ProgressEventArgs e)
    {
      this.events.OnProgress(this, e);
    }


    /// <summary>Handles the Progress event from the DtmManager object.</summary>
    protected virtual void HandleDtmContainerManagerProgress(object sender, ProgressEventArgs e)
    {
      this.events.OnProgress(this, e);
    }


    /// <summary>Propagate the progress event. Do not call externally.</summary>
    ///<remarks>
    ///   exceptionLog Must contain only the dtm exceptions because the Frame calls the SaveAndClose event.
    ///</remarks>
    protected void RaiseProgressEvent(ProgressEventArgs.ProgressType type, String sourceId, Int32 overallProgress,
      String exceptionLog, Boolean within)
    {
      // The source ID is prepended to the log text; while DTMs load, the source is the DTM type
      // name and the log is empty, so the event's log carries just the type name.
      exceptionLog = sourceId + exceptionLog;
      var evt = new ProgressEventArgs(type, overallProgress, exceptionLog, within);
      this.events.OnProgress(this, evt);
    }


    /// <summary>Creates the topology object for this frame project.</summary>
    protected virtual DtmTopology CreateTopologyCore(DtmList dtmList, IEnvironment environment, String projectId)
    {
      // Overridable; called from InitializeDtmList after the DTM list exists, which the topology
      // needs.
      return new DtmTopology(this, this, dtmList, environment);
    }


    protected virtual DtmList CreateDtmListCore()
    {
      return new DtmList(this);
    }


    /// <summary>Performs all required initialization steps after a successful call to <see cref="Open(IDBAdapter2, string, DataAccessModeEnum, out UserInformation[])"/> or <see cref="Create(IDBAdapter2, string)"/>.</summary>
    /// <remarks>Call this method only once during the initialization of a project.</remarks>
    private void InitializeDtmList()
    {
      // The list is created and registered before the topology because the topology is built from
      // it and may resolve it from the container.
      this.dtms = this.CreateDtmListCore();
      base.IocContainer.RegisterInstance<IDtmRuntimeDtmList>(this.dtms, false);

      this.topology = this.CreateTopologyCore(this.dtms, this.environment, this.ProjectID);
      base.IocContainer.RegisterInstance<IDtmRuntimeTopology>(this.topology, false);

      // The container manager is created last and its progress is forwarded to the project events
      // until DisposeRequest detaches it.
      this.AssignDtmManager(new DtmContainerManager(this, this, this.environment));
      this.DtmContainerManager.Progress += this.HandleDtmContainerManagerProgress;
    }


    private void DisposeAllProjectResources()
    {
      if (this.dtms != null)
      {
        this.dtms.DisposeAll();
        this.dtms = null;
      }

      if (this.topology != null)
      {
        this.topology.Dispose();
        this.topology = null;
      }

      if (this.catalogCache != null)
      {
        this.catalogCache.Dispose();
        this.catalogCache = null;
      }

      // Release all database resources.
      if (this.ProjectData != null)
      {
        // Dropping the project data here is what makes DataAccessMode report None afterwards.
        this.ProjectData.Dispose();
        this.AssignProjectData(null);
      }

      ((IDisposable)this.IocContainer).Dispose();
    }


    /// <summary>
    ///   <para>Internal performs the full project loading in order to load all DTMs that
    ///    were part of the project.</para>
    ///   <para>This includes full loading of DTMs and their topology.</para>
    /// </summary>
    private void LoadProjectWithEngineeringData()
    {
      try
      {
        this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Opening, string.Empty, 0, string.Empty, true);

        // Refreshed before the DTM and topology counts are read for the progress total.
        this.ProjectData.Refresh();

        //Initialize DTM list with particiapting DTMs.
        var sequenceNo = 0;
        // Both loading steps share one counter and one total, so progress runs from 0 to 100
        // across both. For example, 3 DTMs and 2 topology entries give a length of 5: the DTMs
        // report 0, 20 and 40, and topology loading continues from sequence 3.
        var length = this.ProjectData.DtmCount + this.ProjectData.TopologyCount;
        this.LoadListOfDtms(ref sequenceNo, length);

        //Load DTM topology.
        this.LoadTopology(ref sequenceNo, length);
      }
      finally
      {
        // Raised in finally so listeners always see the Opening sequence end, even when loading
        // throws.
        this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Opening, string.Empty, 100, string.Empty, true);
        this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Opening, string.Empty, 100, string.Empty, false);
      }
    }


    private void LoadListOfDtms(ref Int32 sequenceNo, Int32 length)
    {
      var dtmDatas = this.ProjectData.DtmData;

      foreach (var dtmData in dtmDatas)
      {
        IDTMListItem dtm;

        try
        {
          dtm = this.dtms.LoadDtmListItem(dtmData);
        }
        catch (FdtVersionDisabledException)
        {
          throw;
        }
        catch (Exception exc)
        {
          // Any other load failure is wrapped with the FrameProject006 message, which stops
          // loading the remaining DTMs.
          throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.FrameProject006, exc);
        }

        // Computed before the increment and truncated by the cast, so the first DTM reports 0;
        // with a length of 3 the DTMs report 0, 33 and 66.
        var progress = (Int32)(sequenceNo * 100.0 / length);
        this.RaiseProgressEvent(ProgressEventArgs.ProgressType.Opening, dtm.DTMTypeInfo.Name, progress, string.Empty, true);
        sequenceNo++;
      }
    }


    private void LoadTopology(ref Int32 sequenceNo, Int32 length)
    {
      var topologyEvents = this.topology.Events;
      // The topology's progress is forwarded only while loading; the handler is removed in finally
      // even if loading throws.
      topologyEvents.Progress += this.HandleDtmTopologyProgress;

      try
      {
        this.topology.LoadNodesEngineeringData(ref sequenceNo, length);
      }
      finally
      {
        topologyEvents.Progress -= this.HandleDtmTopologyProgress;
      }
    }


    private void ProjectDataUnlocked(Object sender, UserInformation lockInfo)
    {
      this.events.OnLockChanged(this, false, lockInfo);
    }

    #region Class member fields

    // Project specific object.
    private DtmList dtms;
    private DtmTopology topology;

    // common object.
    private IEnvironment environment;
    private CatalogCache catalogCache;

    private IDtmContainerManager dtmManager;

    private readonly FrameProjectEvents events;
    private readonly IDtmLifeTimeController lifeTimeController;
    private readonly InterlockedFlag interlock;
    #endregion
  }

  namespace Internal
  {
    /// <summary>
    /// <para>Caches a single instance of the catalog and hands out reference-counted proxies to it.</para>
    /// </summary>
    internal class CatalogCache : IDisposable
    {
      /// <summary>
      /// Holds one catalog container for the project; the cache's own proxy keeps its reference
      /// count above zero while it is cached.
      /// </summary>
      private readonly IDtmRuntimeFrame runtimeFrame;
      private readonly ILogEventListener logEventListener;
      private readonly Object @lock;

      /// <summary>
      /// Container and proxy are set and cleared together: both by CreateCachedItem and both by
      /// ReleaseCachedItem.
      /// </summary>
      private CatalogContainer catalogContainer;
      private CatalogProxy catalogProxy;

      internal CatalogCache(IDtmRuntimeFrame runtimeFrame, ILogEventListener logEventListener)
      {
        this.runtimeFrame = runtimeFrame;
        this.logEventListener = logEventListener;
        this.@lock = new Object();
      }

      public void Dispose()
      {
        // After a catalog change has already released the item there is nothing left to release.
        if (this.catalogProxy != null)
        {
          this.ReleaseCachedItem();
        }
      }


      internal CatalogProxy GetCatalogProxy()
      {
        lock (this.@lock)
        {
          if (this.catalogContainer == null)
          {
            // Created lazily on the first request, or on the first request after a catalog change.
            this.CreateCachedItem();
          }

          // Every caller gets its own proxy, so the catalog is disposed only after the cache's
          // proxy and all handed-out proxies are disposed.
          var catalogProxy = new CatalogProxy(this.catalogContainer);
          return catalogProxy;
        }
      }

      private void CreateCachedItem()
      {
        this.catalogContainer = new CatalogContainer(this.runtimeFrame, this.logEventListener);

        // A change to the catalog drops the cached container, so the next request opens a fresh
        // catalog.
        this.catalogContainer.Catalog.Events.Changed += this.HandleDtmCatalogChangedEvent;

        this.catalogProxy = new CatalogProxy(this.catalogContainer);
      }


      private void ReleaseCachedItem()
      {
        this.catalogContainer.Catalog.Events.Changed -= this.HandleDtmCatalogChangedEvent;

        // Proxies already handed out keep their reference to the old container and keep it usable
        // until they are disposed.
        this.catalogContainer = null;
        // Releases the cache's own reference; if no other proxy is alive the count drops to zero
        // and the catalog is disposed.
        this.catalogProxy.Dispose();
        this.catalogProxy = null;
      }


      private void HandleDtmCatalogChangedEvent(Object sender)
      {
        lock (this.@lock)
        {
          // Runs under the same lock as GetCatalogProxy, so a request never sees the container
          // cleared halfway through.
          this.ReleaseCachedItem();
        }
      }
    }


    /// <summary>
    /// <para>Holds the DTM catalog as well as the lazily queried catalog results.</para>
    /// <para>The catalog is opened with the default data access mode.</para>
    /// </summary>
    internal sealed class CatalogContainer
    {
      /// <summary>
      /// Two locks keep reference counting separate from the lazy query caches.
      /// </summary>
      private readonly IDTMCatalog catalog;
      private readonly Object @lockRefCount;
      private readonly Object @lockData;
      private Int32 refCount;

      private IDeviceTypeInfoEntry[] deviceTypeInfos;
      private Dictionary<String, IDeviceTypeInfoEntry> deviceTypeInfosDictionary;
      private IDtmInfoEntry[] dtmInfos;

      internal CatalogContainer(IDtmRuntimeFrame runtimeFrame, ILogEventListener logEventListener)
      {
        this.@lockRefCount = new Object();
        this.@lockData = new Object();
        // Uses the enum's default value as the access mode.
        this.catalog = runtimeFrame.GetDTMCatalog(default(DataAccessModeEnum), logEventListener);
        // The count starts at zero; each CatalogProxy constructor adds one.
        this.refCount = 0;
      }


      internal IDTMCatalog Catalog
      {
        get { return this.catalog; }
      }


      internal IDeviceTypeInfoEntry[] AllDeviceTypeInfos
      {
        get
        {
          IDeviceTypeInfoEntry[] infos;

          lock (this.@lockData)
          {
            IDeviceTypeInfoEntry[] cached = this.deviceTypeInfos;

            if (cached == null)
            {
              // The query runs at most once per container; later calls return the same cached
              // array.
              this.deviceTypeInfos = infos = this.Catalog.DeviceTypeQuery(string.Empty, string.Empty);
              cached = infos;
            }

            infos = cached;
          }

          return infos;
        }
      }


      internal IDtmInfoEntry[] AllDtmInfos
      {
        get
        {
          IDtmInfoEntry[] infos;

          lock (this.@lockData)
          {
            IDtmInfoEntry[] cached = this.dtmInfos;

            if (cached == null)
            {
              this.dtmInfos = infos = this.Catalog.DTMInfoQuery(string.Empty, string.Empty);
              cached = infos;
            }

            infos = cached;
          }

          return infos;
        }
      }


      internal void IncreaseReferenceCount()
      {
        lock (this.@lockRefCount)
        {
          this.refCount++;
        }
      }


      internal void DecreaseReferenceCount()
      {
        lock (this.@lockRefCount)
        {
          this.refCount--;

          // When the last proxy is disposed the catalog itself is disposed.
          if (this.refCount == 0)
          {
            this.ReleaseCatalog();
          }
        }
      }


      internal IDeviceTypeInfoEntry GetDeviceTypeInfoEntry(ITypeInfoProvider typeInfoProvider)
      {
        lock (this.@lockData)
        {
          if (this.deviceTypeInfosDictionary == null)
          {
            // Building the dictionary reads AllDeviceTypeInfos, which takes the same lock again;
            // C# locks are reentrant, so the same thread does not block.
            this.deviceTypeInfosDictionary = this.CreateDictionary(this.AllDeviceTypeInfos);
          }

          IDeviceTypeInfoEntry deviceTypeInfoEntry;
          // A miss leaves the entry null, which IsInCatalog turns into false.
          this.deviceTypeInfosDictionary.TryGetValue(typeInfoProvider.Identifier, out deviceTypeInfoEntry);

          return deviceTypeInfoEntry;
        }
      }


      private Dictionary<String, IDeviceTypeInfoEntry> CreateDictionary(IEnumerable<IDeviceTypeInfoEntry> deviceTypeInfos)
      {
        // The identifier builder is resolved from the catalog's own container, so the catalog must
        // implement IBaseAspects.
        var iocContainer = ((IBaseAspects)this.catalog).IocContainer;
        var runtimeFactory = iocContainer.Resolve<IDtmRuntimeFactoryFrameScope>(true);

        var dictionary = new Dictionary<String, IDeviceTypeInfoEntry>();

        foreach (var deviceTypeInfo in deviceTypeInfos)
        {
          var identifier = runtimeFactory.BuildDeviceTypeIdentifier(deviceTypeInfo);
          // Entries that produce the same identifier overwrite one another, and the last one wins.
          dictionary[identifier] = deviceTypeInfo;
        }

        return dictionary;
      }


      private void ReleaseCatalog()
      {
        ((IDisposable)this.catalog).Dispose();
      }
    }


    /// <summary>Proxy object that is returned to each project using the catalog cache instance.</summary>
    internal sealed class CatalogProxy : IDisposable, ICatalogProxy
    {
      private readonly CatalogContainer catalogContainer;

      internal CatalogProxy(CatalogContainer catalogContainer)
      {
        this.catalogContainer = catalogContainer;
        // Each proxy adds exactly one reference when it is created, and Dispose removes one.
        this.catalogContainer.IncreaseReferenceCount();
      }

      public IDTMCatalog Catalog
      {
        get { return this.catalogContainer.Catalog; }
      }

      public IDeviceTypeInfoEntry[] AllDeviceTypeInfos
      {
        get { return this.catalogContainer.AllDeviceTypeInfos; }
      }

      public IDtmInfoEntry[] AllDtmInfos
      {
        get { return this.catalogContainer.AllDtmInfos; }
      }

      public void Dispose()
      {
        this.catalogContainer.DecreaseReferenceCount();
      }

      public IDeviceTypeInfoEntry GetDeviceTypeInfoEntry(ITypeInfoProvider typeInfoProvider)
      {
        return this.catalogContainer.GetDeviceTypeInfoEntry(typeInfoProvider);
      }

      public Boolean IsInCatalog(ITypeInfoProvider typeInfoProvider)
      {
        var deviceTypeInfoEntry = this.GetDeviceTypeInfoEntry(typeInfoProvider);
        var isInCatalog = deviceTypeInfoEntry != null;
        return isInCatalog;
      }
    }


    /// <summary>
    /// Keeps delay-save requests open on a DTM container and, optionally, its topology ancestors,
    /// keyed by SystemTag; Dispose stops all of them.
    /// </summary>
    internal class DtmDelaySaveRequestHolder : IDisposable
    {
      private readonly IDtmContainerManager dtmContainerManager;
      private readonly IDtmRuntimeTopology topology;
      private readonly String projectId;
      private readonly Dictionary<Guid, Tuple<DtmContainerHolder, Guid>> delaySaveHandles;

      public DtmDelaySaveRequestHolder(IDtmContainerManager dtmContainerManager, IDtmRuntimeTopology topology, String projectId)
      {
        this.dtmContainerManager = dtmContainerManager;
        this.topology = topology;

        this.projectId = projectId;
        this.delaySaveHandles = new Dictionary<Guid, Tuple<DtmContainerHolder, Guid>>();
      }


      public void Dispose()
      {
        this.StopAllDelaySaveRequests();
      }


      public void StartDelaySaveRequests(DtmContainerHolder holder, Boolean recursive = true)
      {
        if (holder == null) return;

        this.StartDelaySaveRequestOn(holder);

        if (!recursive) return;

        // Walks up the topology from the DTM's node, found by DTM ID even if the node is still
        // preliminary.
        this.StartDelaySaveRequestsRecursively(this.topology.FindNodeWithPreliminary(holder.DtmContainer.DtmId));
      }


      private void StartDelaySaveRequestOn(DtmContainerHolder holder)
      {
        // Only FDT1 containers support delay-save requests; any other container is skipped
        // silently.
        var dtmContainer = holder?.DtmContainer as IDtmContainerFdt1;
        if (dtmContainer == null) return;

        Guid dtmContainerType = dtmContainer.SystemTag;

        // Only one request per SystemTag, so ancestors shared through several parents are started
        // once.
        if (this.delaySaveHandles.ContainsKey(dtmContainerType)) return;

        var handle = dtmContainer.StartDelaySaveRequests(this, this.projectId);

        // A duplicate of the holder is stored because the caller's holder may be disposed
        // afterwards, as the using block in the recursion does.
        this.delaySaveHandles.Add(dtmContainerType, new Tuple<DtmContainerHolder, Guid>(holder.Duplicate(this, this.projectId), handle));

      }


      private void StartDelaySaveRequestsRecursively(ITopologyNode node)
      {
        if (node == null) return;
        var parentNodes = node.ParentNodes;

        foreach (ITopologyNode parentNode in parentNodes)
        {
          // A parent that already has a request, or whose container TryGetDtmContainer does not
          // return, is not climbed any further.
          if (!this.delaySaveHandles.ContainsKey(parentNode.SystemTag))
          {
            var holder = this.dtmContainerManager.TryGetDtmContainer(parentNode.SystemTag);

            if (holder != null)
            {
              using (holder) this.StartDelaySaveRequestOn(holder);

              this.StartDelaySaveRequestsRecursively(parentNode);
            }
          }
        }
      }


      private void StopAllDelaySaveRequests()
      {
        while (this.delaySaveHandles.Count > 0)
        {
          // Entries are removed one at a time from the front until the dictionary is empty.
          var first = this.delaySaveHandles.First();
          var holder = first.Value.Item1;

          try
          {
            ((IDtmContainerFdt1)holder.DtmContainer).StopDelaySaveRequests(first.Value.Item2);
          }
          finally
          {
            // Disposal and removal happen in finally, so an exception from StopDelaySaveRequests
            // still drops that entry before propagating and leaves the later entries in place.
            holder.Dispose();
            this.delaySaveHandles.Remove(first.Key);
          }
        }
      }

    }
  }
}
