namespace MelmeNix.DtmRuntime.Fdt1.Project
{
  using System;
  using System.Collections.Generic;
  using System.Globalization;
  using System.Linq;
  using System.Threading;
  using System.Text;
  using MelmeNix.DtmRuntime.Actions;
  using MelmeNix.DtmRuntime.Data;
  using MelmeNix.DtmRuntime.Fdt1.Resources;
  using MelmeNix.Runtime;
  using MelmeNix.Runtime.Callbacks;
  using MelmeNix.Runtime.ComponentImplementation.Project;
  using MelmeNix.Runtime.Exceptions;
  using EnvironmentBrokenException = MelmeNix.Runtime.Exceptions.COMEnvironmentBrokenException;
  using MelmeNix.Runtime.Utilities;
  using MelmeNix.Runtime.Utilities.Fdt1;
  using MelmeNix.Runtime.WinApi;
  using MelmeNix.Tests.Mocks;

  /// <summary>
  /// Classe d'administration des  <see cref="DtmContainerFdt1">conteneurs</see> FDT 1.2
  /// </summary>
  internal class DtmContainerManagerFdt1 : BaseAspectsFdt1, IDtmContainerManagerFdt1, IDtmContainerManagerFdt1Extra, IDtmContainerEnvironmentFdt1
  {
    /// <summary>Valeur par défaut du nombre maximal de DTMs instanciés simultanément.</summary>
    private const int DefaultRunningFdt1DtmLimit = 20;

    /// <summary>
    /// Objet <see cref="IEnvironment">environnement</see>.
    /// </summary>
    private readonly IEnvironment _environment;

    /// <summary>Référence sur l'objet frameProject.</summary>
    private readonly IDtmRuntimeProject _frameProject;

    /// <summary>
    /// Dictionnaire des conteneurs des DTMs instanciés. 
    /// La clé contient l'id du DTM et la valeur le conteneur de DTM associé.
    /// Les DTMs contenus dans ce dictionnaire ont peut-être déjà été arrêtés. Pour cela, il faut les traiter dans un verrou.
    /// </summary>
    private readonly Dictionary<string, DtmContainerFdt1> _dtmContainers;

    /// <summary>
    /// List des conteneurs des DTMs qui s'arrêtent après l'appel de la méthode DisposeRequest().
    /// COM peut, pour des raisons de certification ouvrir et fermer (sans lancer Release) le DTM lors de chaque requête depuis le Proxy.
    /// </summary>
    private readonly List<DtmContainerFdt1> _disposingDtmContainers;
    
    /// <summary>
    /// Liste des clés dans l'ordre de leur ajout.
    /// </summary>
    private readonly IList<string> _dtmContainerKeys;

    /// <summary>Objet utilisé pour l'exclusion des processus en cours sur la liste des DTMs instanciés.</summary>
    private readonly object _containersLock;

    /// <summary>Apartment utilisé pour démarrer les DTMs FDT1.2.</summary>
    private IDisposable _dtmApartment;

    /// <summary>Thread pour collecter les DTMS non-utilisés</summary>
    private Thread _collectUnusedDtmsThread;

    /// <summary>Indique qu'une allégement de la mémoire est demandée.</summary>
    private bool _dtmCollectionRequested;

    /// <summary>Evénement signalant l'arrêt du thread de collecte</summary>
    private ManualResetEvent _stopCollectionThreadEvent;

    /// <summary>Culture active utilisée lors du démarrage de DTMs.</summary>
    private CultureInfo _culture;

    /// <summary>Nombre maximal de DTMs instanciés simultanément.</summary>
    private readonly int _limitStartedDtms;

    /// <summary>Le modèle de threding utilisé pour les DTM1.2</summary>
    private readonly DTMThreadingModelEnum _dtmThreadingModel;

    /// <summary>Objet utilisé pour empêcher la multiple dispose sur le manager.</summary>
    private readonly InterlockedFlag _isDisposing;

    /// <summary>Objet utilisé pour empêcher la multuiple dispose pour les dtms non utilisée.</summary>
    private readonly InterlockedFlag _isDisposingUnusedDtms;

    /// <summary>Objet utilisé pour empecher plusieur fois la FinalDispose </summary>
    private readonly InterlockedFlag _isInFinalDisposeContainers;

    /// <summary> Objet utilisé pour empêcher Deadlocks critiques dans les repasses. </summary>
    private readonly object _addDtmContainerLock = new object();

    /// <summary>Indique a quelle moment les DTMs pourraient être collectés</summary>
    private DateTime _collectionTime = DateTime.Now;

    /// <summary>Queue of the child DTM events sent to the parents of the DTMs.</summary>
    private IChildDtmEventDispatcher _childDtmEventDispatcher;

    /// <summary>
    /// Constructeur
    /// </summary>
    /// <param name="project">
    /// Objet projet FDT.
    /// </param>
    /// <param name="environment">
    /// Objet environnement.
    /// </param>
    /// <param name="aspects">
    /// Aspects of the project scope.
    /// </param>
    protected internal DtmContainerManagerFdt1(IBaseAspects aspects, IDtmRuntimeProject project, IEnvironment environment) 
      : base(aspects)
    {
      if (environment == null)
      {
        throw new ArgumentNullException(nameof(environment));
      }

      _frameProject = project;
      _environment = environment;
      // The containers find their manager in the container of the project.
      IocContainer.RegisterInstance<IDtmContainerManagerFdt1>(this, false);
      _dtmContainers = new Dictionary<string, DtmContainerFdt1>();
      _disposingDtmContainers = new List<DtmContainerFdt1>();
      _dtmContainerKeys = new List<string>();
      _containersLock = new object();

      _isDisposing = new InterlockedFlag();
      _isDisposingUnusedDtms = new InterlockedFlag();
      _isInFinalDisposeContainers = new InterlockedFlag();

      // The UI culture of the constructing thread is captured. New containers start with it until
      // ChangeCulture replaces it.
      _culture = Thread.CurrentThread.CurrentUICulture;

      // The limit defaults to 20 when the RunningDTMLimit setting is absent. A value of zero or
      // less is only logged here.
      _limitStartedDtms = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"RunningDTMLimit\"]", DefaultRunningFdt1DtmLimit);
      if (_limitStartedDtms <= 0)
      {
        string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.RunningFdt1DtmLimitIsTooLow, _limitStartedDtms, DefaultRunningFdt1DtmLimit);
        LogEvent(LogEventTypeEnum.intern, message);
      }

      _dtmThreadingModel = DtmRuntimeFactoryFdt1.GetFdt1ThreadingModel(this);

      this.SurrogateManager = Fdt1SurrogateManagerFactory.CreateSurrogateManager(this, _dtmThreadingModel);

      _dtmCollectionRequested = false;
      _stopCollectionThreadEvent = new ManualResetEvent(false);
      ThreadStart threadStart = this.CollectUnusedDtms;
      // The thread is a background thread, so it does not keep the process alive. It stops when
      // Dispose sets _stopCollectionThreadEvent.
      _collectUnusedDtmsThread = new Thread(threadStart)
      {
          Name = "Collect Unused DTMs",
          IsBackground = true,
          Priority = ThreadPriority.BelowNormal
      };
      _collectUnusedDtmsThread.Start();
    }

    internal void BlockDtmCollection()
    {
        // Each call pushes collection back by one second from now. Example: calls made 0.5 s apart
        // keep collection blocked until 1 s after the last one.
        _collectionTime = DateTime.Now + TimeSpan.FromMilliseconds(1000);
    }

    private void CollectUnusedDtms()
    {
        do
        {
            // WaitOne returns true only after Dispose has set the event, which ends the thread.
            // Otherwise the loop runs about once per second.
            if (_stopCollectionThreadEvent.WaitOne(1000))
            {
                break;
            }
            // While BlockDtmCollection keeps _collectionTime in the future, pending collection
            // requests stay queued.
            bool continueToWait = DateTime.Now <= this._collectionTime;
            var mainThreadSynchronizationContext = IocContainer.Resolve<ISynchronizationContext>();
            if (!continueToWait && _dtmCollectionRequested)
            {
                // The request flag is cleared before posting. DisposeUnusedDtmsImpl sets it again
                // when it cannot collect, so the work is retried on a later tick.
                this._dtmCollectionRequested = false;
                mainThreadSynchronizationContext = IocContainer.Resolve<ISynchronizationContext>();

                if (mainThreadSynchronizationContext != null)
                {
                    Action outerThreadContext = delegate
                    {
                        DisposeUnusedDtmsImpl(false);
                    };
                    // The disposal runs through the synchronization context rather than on this
                    // background thread. If no context resolves, the request is dropped.
                    mainThreadSynchronizationContext.Post(outerThreadContext);
                }
            }
            // This is posted on every tick while a context resolves, whether or not a collection
            // was requested. It finalizes containers waiting in the disposing list.
            if (mainThreadSynchronizationContext != null)
            {
                Action outerThreadContext = delegate
                {
                    FinalDisposeContainers();
                };
                mainThreadSynchronizationContext.Post(outerThreadContext);
            }

        } while (true);
    }

    #region "Multidtm dispose methods"
    /// <summary>
    /// Try to dipose dtms withouth a child and not used by another dtm. Keep parent dtams of the given node.
    /// </summary>
    /// <param name="parentNode">Keep the Dtms of this node and all parents node.</param>
    private void CollectStrategy_Remove(ITopologyNode parentNode)
    {
      var dtmContainers = this.CloneDtmContainerList();
      //Find current dtmcontainer.
      var notToBeDisposed = new List<DtmContainerFdt1>();
      // First throws InvalidOperationException when no container exists for parentNode.
      notToBeDisposed.Add(dtmContainers.First(container => container.DtmId == parentNode.NodeID));
      // The parent's direct children are kept, along with the parent itself.
      notToBeDisposed.AddRange(dtmContainers.Where(fdt1DtmContainer => parentNode.ChildNodes.Any(topologyNode => topologyNode.NodeID == fdt1DtmContainer.DtmId)));
      foreach (var ntbd in notToBeDisposed)
      {
          dtmContainers.Remove(ntbd);
      }
      var toBeDisposed = dtmContainers;
      // Remove all nodes upper in the tree.
      this.RemoveAllParentNodes(toBeDisposed, parentNode);
      if (toBeDisposed.Any())
      {
          //Execute the strategy for the filtered containers
          DisposeUnusedDtmsJob disposeJob = new DisposeUnusedDtmsJob(_limitStartedDtms);
          disposeJob.Execute(toBeDisposed.Cast<IDtmLifeTime>(), true);
      }
    }

	/// <summary>
    /// Remove from the list 'toBeDisposed' the node 'parentNode' and all his parent nodes.
    /// </summary>
    /// <param name="toBeDisposed">The container list.</param>
    private void RemoveAllParentNodes(List<DtmContainerFdt1> toBeDisposed, ITopologyNode parentNode)
    {
        // The walk goes upward through every parent path. A node reached by several paths is
        // visited once per path.
        if (parentNode.ParentNodes.Any())
        {
            toBeDisposed.RemoveAll((container) => parentNode.ParentNodes.Any((node) => node.NodeID == container.DtmId));
            foreach (var upperNode in parentNode.ParentNodes)
            {
                RemoveAllParentNodes(toBeDisposed, upperNode);
            }
        }
    }

    /// <summary>
    /// Try to dipose dtms withouth a sibling. Keep parent dtams of the given node.
    /// </summary>
    /// <param name="parentNode">Keep the Dtms of this node and all parents node.</param>
    private void CollectStrategy_Add(ITopologyNode parentNode)
    {
        var parentNodes = parentNode.ParentNodes;
        var toBeCollected = new List<ITopologyNode>();
        foreach (var node in parentNodes)
        {
            // These are the siblings of parentNode under each of its parents. A node shared by
            // several parents can appear more than once.
            toBeCollected.AddRange(node.ChildNodes.Where(topologyNode => topologyNode.NodeID != parentNode.NodeID));
        }
        if (toBeCollected.Count == 0) return;


		var dtmContainers = this.CloneDtmContainerList();
        var toBeDisposed = new List<DtmContainerFdt1>();
        foreach (var sibling in toBeCollected)
        {
            // Each sibling is collected together with its direct children.
            Func<DtmContainerFdt1, bool> isRequiered = container => container.DtmId == sibling.NodeID ||
                                                                     sibling.ChildNodes.Any(
                                                                         topologyNode =>
                                                                         topologyNode.NodeID == container.DtmId);
            var containers = dtmContainers.Where(isRequiered);
            toBeDisposed.AddRange(containers);
        }

        if (toBeDisposed.Any())
        {
			//Execute the strategy for the filtered containers
			DisposeUnusedDtmsJob disposeJob = new DisposeUnusedDtmsJob(_limitStartedDtms);
			disposeJob.Execute(toBeDisposed.Cast<IDtmLifeTime>(), true);
        }
    }

    /// <summary>
    /// Kick some dtm out of the memory.
    /// </summary>
    /// <param name="parentNode">Are not collected.</param>
    public void CollectUnusedSiblings(ITopologyNode parentNode)
    {
      // Nothing is collected while the count is at or below the limit.
      if (this.DtmContainerCount <= _limitStartedDtms) return;

      // Only strategies 1 and 2 act. The default, 0, and any other value leave everything loaded.
      int memoryManagementStrategy = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"MemoryManagementStrategy\"]", 0);
      switch (memoryManagementStrategy)
      {
          case 1:
              this.CollectStrategy_Add(parentNode);
              break;
          case 2:
              this.CollectStrategy_Remove(parentNode);
              break;
      }
    }

    #endregion "Multidtm dispose methods"

    #region Events

    /// <summary>Fortschitt event handling</summary>
    public event ProgressEventHandler Progress;

    /// <summary>Raised when the number of running DTMs changes</summary>
    public event DTMRunningChangedHandler NumberOfRunningDtmsChanged;

    #endregion

    #region Public properties

    /// <summary>
    /// Gets the fdt user information XML file.
    /// </summary>
    /// <returns>
    /// The contents of the Fdt user information file.
    /// </returns>
    public string FdtUserInformationXml
    {
      get
      {
        string fdtUserInformationXml = XmlFunctions.CreateFdtUserInformationXml(_frameProject.ProjectID, this.UserInformation);

        // The generated XML is validated before it is returned, so invalid content fails here
        // rather than in the DTM.
        IocContainer.Resolve<IFdt1Validator>(true).ValidateXmlDataReader(fdtUserInformationXml);

        return fdtUserInformationXml;
      }
    }

    /// <summary>
    /// Gets the operation mode of data access, and page switching of the FDT1.2 device.
    /// </summary>
    public virtual DataAccessModeEnum DataAccessMode
    {
      get
      {
        DataAccessModeEnum mode = _frameProject.DataAccessMode;
        return mode;
      }
    }

    /// <summary>
    /// Gets the number of currently running DTMs.
    /// </summary>
    /// <returns>
    /// The number of currently running DTMs.
    /// </returns>
    public int DtmContainerCount
    {
      get
      {
        lock (_containersLock)
        {
          return _dtmContainers.Count;
        }
      }
    }

    /// <summary>
    /// Returns the information whether one of the DTMs in the project are in the RUNNING state.
    /// </summary>
    public bool HasRunningDtm
    {
      get
      {
        lock (_containersLock)
        {
          return _dtmContainers.Values.Any(container => container.IsRunning);
        }
      }
    }

    /// <summary>
    /// Manager of surrogate objects used for generation of protocols.
    /// </summary>
    public IFdt1SurrogateManager SurrogateManager { get; private set; }
    #endregion

    #region Public methods

    /// <summary>
    /// Disposes the specified objects.
    /// </summary>
    /// <param name="forced">If set to <c>true</c>, disposing is forced.</param>
    public void DisposeRequest(bool forced)
    {
      // To prevent race conditions
      // Will automatically reset when releasing the lock.
      if (_isDisposing.CheckAndSet())
      {
        return;
      }

      try
      {
        DisposeAllDtms(forced);

        // The DTMs are shut down before the apartment, the surrogate manager and the collection
        // thread are released.
        Dispose();
      }
      finally
      {
        _isDisposing.Reset();
      }
    }

    /// <summary>
    /// Prepares for start new DTM.
    /// </summary>
    /// <returns>The wrapper of the COM object IDtm</returns>
    public DtmContainerFdt1 PrepareForStartNewDtm()
    {
      var dtmContainer = this.CreateDtmContainer();
      return dtmContainer;
    }

    /// <summary>
    /// Starts new DTM.
    /// </summary>
    /// <param name="data">The data of the requested DTM.</param>
    /// <param name="fdt1DtmContainer">The DtmContainer which contains the DTM instance.</param>
    /// <returns>
    /// The id of the started DTM.
    /// </returns>
    public string StartNewDtm(IDtmData data, DtmContainerFdt1 fdt1DtmContainer)
    {
      // Only a collection request is made here, so the new DTM can start without waiting for
      // disposal.
      DisposeUnusedDtms(false);
        // The registration keeps a client reference on the container while it starts. The finally
        // removes it.
        Guid token = fdt1DtmContainer.ClientReferences.Register(this, "StartNewDtm");
        try
        {
            string dtmId = data.DtmId;
            AddDtmContainer(fdt1DtmContainer, dtmId);

            // check data
            ITypeInfoProviderFdt1 fdt1TypeInfo = data.DeviceTypeInfo as ITypeInfoProviderFdt1;

            fdt1DtmContainer.StartNewDtm(data);

            RaiseNumberOfRunningDtmsChangedEvent(this.DtmContainerCount);
            return dtmId;
        }
      catch (EnvironmentBrokenException)
      {
          // This exception is passed through unchanged, without removing the container from the
          // dictionary.
          throw;
      }
      catch (Exception ex)
      {
          string dtmId = data.DtmId;
          this.RemoveDtmContainer(dtmId);
          if (fdt1DtmContainer != null)
          {
              fdt1DtmContainer.ClientReferences.Unregister(token);
              fdt1DtmContainer.DisposeRequest(true);
              // Setting the variable to null stops the finally from unregistering the token a
              // second time.
              fdt1DtmContainer = null;
          }
          throw RuntimeFrameException.GetCausalException(this, ex.Message, ex);
      }
      finally
      {
        if (fdt1DtmContainer != null)
        {
          fdt1DtmContainer.ClientReferences.Unregister(token);
        }
      }
    }

    /// <summary>
    /// Starts new DTM.
    /// </summary>
    /// <param name="data">The data of the requested DTM.</param>
    /// <param name="fdt1DtmContainer">The DtmContainer which contains the DTM instance.</param>
    /// <param name="dtmState">State of the DTM.</param>
    /// <param name="fdtVersion">The FDT version.</param>
    /// <returns>
    /// The id of the started DTM.
    /// </returns>
    public string StartNewDtm(IDtmData data, DtmContainerFdt1 fdt1DtmContainer, DTMStateMachineEnum dtmState, FDTVersion fdtVersion)
    {
      // dispose unused dtms in order to get enough communication resources 
      DisposeUnusedDtms(false);

      // before IDtm.Open() should be called IDtm.Close(). Some devices needs it.
      // If the Dtm is in the accessability list, it will free some resources.
      string dtmId = data.DtmId;
      // If no container exists for this id, this call does nothing.
      this.DisposeDtm(dtmId, true, true);

        Guid token = fdt1DtmContainer.ClientReferences.Register(this, "StartNewDtm");
      try
      {
        AddDtmContainer(fdt1DtmContainer, dtmId);

        // check data
        ITypeInfoProviderFdt1 fdt1TypeInfo = data.DeviceTypeInfo as ITypeInfoProviderFdt1;

        fdt1DtmContainer.StartNewDtm(data, dtmState, fdtVersion);

        RaiseNumberOfRunningDtmsChangedEvent(this.DtmContainerCount);
        return dtmId;
      }
      catch (Exception ex)
      {
        RemoveDtmContainer(dtmId);
        if (fdt1DtmContainer != null)
        {
            fdt1DtmContainer.ClientReferences.Unregister(token);
            fdt1DtmContainer.DisposeRequest(true);
            fdt1DtmContainer = null;
        }

        throw RuntimeFrameException.GetCausalException(this, ex.Message, ex);
      }
      finally
      {
        if (fdt1DtmContainer != null)
        {
            fdt1DtmContainer.ClientReferences.Unregister(token);
        }
      }
    }

    /// <summary>
    /// Prepares to load a Dtm. This method is intended for up/download and SAVE/LOAD
    /// </summary>
    public DtmContainerFdt1 LoadDtm(string dtmId, DTMStateMachineEnum dtmState, FDTVersion fdtVersion)
    {
        DtmContainerFdt1 dtmContainer = null;
        Guid clientToken = Guid.Empty;
        try
        {
            // Any previous instance with this id is released before the new container is created.
            DisposeDtm(dtmId, true, true);
            DtmListItemFdt1 dtmItem = GetDtmListItem(dtmId) as DtmListItemFdt1;
            if (dtmItem == null)
            {
                // Ids that are not FDT1.2 list items return null, after any existing container has
                // already been disposed.
                return null;
            }

            // dispose unused dtms in order to save communication resources 
            DisposeUnusedDtms(false);

            // Der Container willl nicht gelockt, da der Container erst später eingefügt wird.
            // getContainer() würde auch lock machen. Da aber fdt1DtmContainer noch nicht in der Liste ist,
            // ist dtmContainer immmers null.
            dtmContainer = CreateDtmContainer();

            clientToken = dtmContainer.ClientReferences.Register(this, "LoadDtm");

            AddDtmContainer(dtmContainer, dtmId);

            dtmItem.RegisterDtmListForDtmContainerEvents(dtmContainer);

            // check data
            ITypeInfoProviderFdt1 fdt1TypeInfo = dtmItem.DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;
            dtmContainer.LoadDtm(dtmItem.DtmData, dtmState, fdtVersion);

            RaiseNumberOfRunningDtmsChangedEvent(this.DtmContainerCount);

            return dtmContainer;
        }
        catch (Exception exception)
        {
            this.RemoveDtmContainer(dtmId);
            if (dtmContainer != null)
            {
                dtmContainer.DisposeRequest(true);
                dtmContainer = null;
            }

            throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMContainerMng004, exception);
        }
        finally
        {
            // The token is checked against Guid.Empty because the failure may have happened before
            // registration.
            if (dtmContainer != null && clientToken != Guid.Empty)
            {
                dtmContainer.ClientReferences.Unregister(clientToken);
            }
        }
    }

    /// <summary>
    /// Prepares to load a Dtm. This method is intended for up/download and SAVE/LOAD
    /// </summary>
    public DtmContainerHolder LoadDtm(string dtmId)
    {
        DtmContainerFdt1 dtmContainer = null;
        Guid clientToken = Guid.Empty;
        try
        {
            // This fast path returns an existing container without taking _addDtmContainerLock.
            DtmContainerHolder dtmHolder = this.TryGetDtmContainer(dtmId);
            if (dtmHolder != null)
            {
                return dtmHolder;
            }
            IDTMListItem item = this.GetDtmListItem(dtmId);
            var dtmItem = item as DtmListItemFdt1;
            // Ids that are not FDT1.2 list items yield null. LoadDtmAndExecute treats that as
            // "nothing to run".
            if (dtmItem == null)
            {
                return null;
            }
            // dispose unused dtms in order to save communication resources 
            DisposeUnusedDtms(false);
            // The container is looked up again under this lock. Another thread may have added the
            // same id between the first lookup and here, and Dictionary.Add would throw on the
            // duplicate key.
            lock (_addDtmContainerLock)
            {
                dtmHolder = TryGetDtmContainer(dtmId);
                if (dtmHolder != null)
                {
                    return dtmHolder;
                }
                // Der Container willl nicht gelockt, da der Container erst später eingefügt wird.
                // getContainer() würde auch lock machen. Da aber fdt1DtmContainer noch nicht in der Liste ist,
                // ist dtmContainer immmers null.
                dtmContainer = this.CreateDtmContainer();

                clientToken = dtmContainer.ClientReferences.Register(this, "LoadDtm");

                AddDtmContainer(dtmContainer, dtmId);
            }
            dtmItem.RegisterDtmListForDtmContainerEvents(dtmContainer);

            // check data
            ITypeInfoProviderFdt1 fdt1TypeInfo = dtmItem.DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;
            dtmContainer.LoadDtm(dtmItem.DtmData);
            // the active protocold can change from the personality of DTM13 or DTM14.
            // But the DTM loading can be done from other Containers.
            if (!dtmContainer.ActiveProtocols.Any())
            {
                ((DtmTopology)this._frameProject.Topology).InitializeActiveProtocolsOfDtmContainer(dtmContainer);
            }
            RaiseNumberOfRunningDtmsChangedEvent(this.DtmContainerCount);

            // The caller owns the returned holder and must dispose it.
            return new DtmContainerHolder(dtmContainer, this, null);
        }
        catch (EnvironmentBrokenException)
        {
            throw;
        }
        catch (Exception exception)
        {
            this.RemoveDtmContainer(dtmId);
            if (dtmContainer != null)
            {
                dtmContainer.DisposeRequest(true);
                dtmContainer = null;
            }

            throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMContainerMng004, exception);
        }
        finally
        {
            if (dtmContainer != null && clientToken != Guid.Empty)
            {
                dtmContainer.ClientReferences.Unregister(clientToken);
            }
        }
    }

    internal void LoadDtmAndExecute(string dtmId, Action<DtmContainerFdt1> action)
    {
        using (DtmContainerHolder holder = LoadDtm(dtmId))
        {
            // A C# using statement accepts a null holder, so returning here is valid.
            if (holder == null) return;
            action((DtmContainerFdt1)holder.DtmContainer);
        }
    }

    internal FuncResult<TResult> LoadDtmAndExecute<TResult>(string dtmId, Func<DtmContainerFdt1, TResult> function)
    {
        using (DtmContainerHolder holder = LoadDtm(dtmId))
        {
            // An empty FuncResult tells the caller that the DTM could not be loaded, as distinct
            // from a function result.
            if (holder == null) return new FuncResult<TResult>();
            var returnValue = function((DtmContainerFdt1)holder.DtmContainer);
            return new FuncResult<TResult>(returnValue);
        }
    }
    /// <summary>
    /// actionAlt runs only when no container is loaded for the id.
    /// </summary>
    internal void TryGetDtmAndExecute(string dtmId, Action<DtmContainerFdt1> action, Action actionAlt = null)
    {
        DtmContainerHolder holder = TryGetDtmContainer(dtmId);
        if (holder != null)
        {
            using (holder)
            {
                action((DtmContainerFdt1)holder.DtmContainer);
            }
        }
        else if (actionAlt != null)
        {
            actionAlt();
        }
    }

        /// <summary>
        /// Import the specified data set
        /// </summary>
        /// <param name="dtmImportExportData">The data with the imported DTM container.</param>
        /// <param name="data">The data of the requested DTM.</param>
        /// <param name="behavior">The behavior how to load the imported data.</param>
        public void ImportDtm(DTMImportExportData dtmImportExportData, IDtmData data, ImportBehavior behavior)
        {
            // dispose unused dtms in order to save communication resources 
            DisposeUnusedDtms(false);

            string dtmId = data.DtmId;

            DtmContainerFdt1 dtmContainer = null;
            Guid clientToken = Guid.Empty;
            try
            {
                // Der Container willl nicht gelockt, da der Container erst später eingefügt wird.
                // getContainer() würde auch lock machen. Da aber fdt1DtmContainer noch nicht in der Liste ist,
                // ist dtmContainer immmers null.
                dtmContainer = this.CreateDtmContainer();

                clientToken = dtmContainer.ClientReferences.Register(this, "ImportDtm");

                AddDtmContainer(dtmContainer, dtmId);

                // check data
                ITypeInfoProviderFdt1 fdt1TypeInfo = data.DeviceTypeInfo as ITypeInfoProviderFdt1;

                bool isSuccessful = dtmContainer.ImportDtm(data, dtmImportExportData, behavior);
                if (isSuccessful)
                {
                    RaiseNumberOfRunningDtmsChangedEvent(this.DtmContainerCount);
                }
                else
                {
                    // On an unsuccessful import the container leaves the running set. Setting it
                    // to null skips unregistering the token in the finally.
                    RemoveDtmContainer(dtmId);
                    dtmContainer.ClientReferences.Unregister(clientToken);
                    dtmContainer.DisposeRequest(true);
                    dtmContainer = null;
                }
            }
            catch (Exception exception)
            {
                RemoveDtmContainer(dtmId);
                if (dtmContainer != null)
                {
                    dtmContainer.DisposeRequest(true);
                    dtmContainer = null;
                }

                throw RuntimeFrameException.GetCausalException(this, exception.Message, exception);
            }
            finally
            {
                if (dtmContainer != null && clientToken != Guid.Empty)
                {
                    dtmContainer.ClientReferences.Unregister(clientToken);
                }
            }
        }

    ///<summary>
    /// Determines whether the specified dtm id is contained.
    ///</summary>
    ///<param name="dtmId">The dtm id.</param>
    ///<returns>
    ///<c>true</c> if the specified dtm id is contained; otherwise, <c>false</c>.
    ///</returns>
    public bool Contains(string dtmId)
    {
      lock (_containersLock)
      {
        return _dtmContainers.ContainsKey(dtmId);
      }
    }

    /// <summary>
    /// Tries to get DtmContainer with the specified dtm id. If the container is not contained <c>null</c> will be returned
    /// </summary>
    /// <param name="dtmId">The dtm id.</param>
    /// <returns>The DtmContainer with the specified dtm id.</returns>
    public DtmContainerHolder TryGetDtmContainer(string dtmId)
    {
      lock (_containersLock)
      {
          DtmContainerFdt1 container;
          if (_dtmContainers.TryGetValue(dtmId, out container))
        {
            return new DtmContainerHolder(container, this, null);
        }
      }

      return null;
    }

    ///<summary>
    /// Determines whether the DTM with the specified id is active.
    ///</summary>
    ///<param name="dtmId">The DTM id.</param>
    ///<returns>
    ///<c>true</c> if the Dtm with the specified id is not null and active; otherwise, <c>false</c>.
    ///</returns>
    public bool IsDtmActive(string dtmId)
    {
        using (var dtmHolder = TryGetDtmContainer(dtmId))
        {
            return dtmHolder != null && dtmHolder.DtmContainer.IsActive;
        }
    }

    /// <summary>
    /// Makes an thread safe clone of the Dtm container list, in order to access the containers.
    /// </summary>
    /// <returns>
    /// List of all runnig dtm containers
    /// </returns>
    public List<DtmContainerFdt1> CloneDtmContainerList()
    {
      lock (_containersLock)
      {
        return new List<DtmContainerFdt1>(_dtmContainers.Values);
      }
    }

    /// <summary>
    /// Makes an thread safe clone of the disposing Dtm container list, in order to access the containers.
    /// </summary>
    /// <returns>
    /// List of all disposing dtm containers
    /// </returns>
    public List<DtmContainerFdt1> CloneDisposingDtmContainerList()
    {
        lock (this._containersLock)
        {
            return new List<DtmContainerFdt1>(this._disposingDtmContainers);
        }
    }

    /// <summary>
    /// Sets the state of the DTM from OFFLINE to ONLINE
    /// </summary>
    /// <param name="dtmId">The dtm id.</param>
    /// <param name="commContainer">The comm container.</param>
    public void SetDtmOnline(string dtmId, ICommChannelContainer commContainer)
    {
      IDTMList dtms = _frameProject.DTMs;
      DtmListItemFdt1 dtmItem;
      try
      {
        // An unknown id makes the indexer throw ArgumentOutOfRangeException, which is reported as
        // InvalidOperationException. A non-FDT1.2 item would fail the cast, and that is not caught
        // here.
        dtmItem = (DtmListItemFdt1)dtms[dtmId];
      }
      catch (ArgumentOutOfRangeException)
      {
        throw new InvalidOperationException(FrameProjectResources.DTMContainerMng010);
      }

      // Unlike SetDtmOffline, this loads the DTM if it is not running yet.
      LoadDtmAndExecute(dtmItem.DTMID, container => container.SetDtmOnline(commContainer));
    }

    /// <summary>
    /// Sets the state of the DTM from ONLINE(com down/show UI) to OFFLINE(close com/show UI)
    /// </summary>
    /// <param name="dtmId">The dtm id.</param>
    /// <param name="forced">If set to <c>true</c>, any errors that occur will be ignored; otherwise, DTM has to react appropriately.</param>
    public void SetDtmOffline(string dtmId, bool forced)
    {
      ITopology topology = _frameProject.Topology;
      ITopologyNodeCollection topologyNodes = topology.AllNodes;
      if (!topologyNodes.Contains(dtmId))
      {
        throw new InvalidOperationException(FrameProjectResources.DTMContainerMng010);
      }

      ITopologyNode topologyNode = topologyNodes[dtmId];
      ITopologyNodeCollection childNodes = topologyNode.ChildNodes;
      // Children are switched offline recursively before the node itself, so a parent never goes
      // offline while a child still uses it.
      foreach (ITopologyNode childNode in childNodes)
      {
        string nodeId = childNode.NodeID;
        SetDtmOffline(nodeId, forced);
      }
      
      // Only DTMs that are already loaded are switched offline. Nothing is loaded just to take it
      // offline.
      this.TryGetDtmAndExecute(dtmId, container => container.SetDtmOffline(forced));
    }

    /// <summary>
    /// Disposes the DTM.
    /// </summary>
    /// <param name="dtmId">The dtm id.</param>
    /// <param name="forced">If set to <c>true</c>, any errors that occur will be ignored; otherwise, DTM has to react appropriately.</param>
    /// <param name="callPrepareToRelease">If false you have to call after this the function CheckAndFinalizeContainer()</param>
    public void DisposeDtm(string dtmId, bool forced, bool callPrepareToRelease)
    {
        DtmContainerHolder holder = TryGetDtmContainer(dtmId);
        if (holder == null)
        {
            // There is no corresponding container.
            return;
        }

        DtmContainerFdt1 dtmContainer = (DtmContainerFdt1)holder.DtmContainer;
        // The holder is released first, so this call does not keep its own reference while the
        // container is being disposed.
        holder.Dispose();

        dtmContainer.DisposeRequest(forced, callPrepareToRelease);
    }

    ///<summary>
    /// Called after the DTM was disposed
    ///</summary>
    ///<param name="container">The Dtm container disposed.</param>
    public void OnDtmContainerDisposed(DtmContainerFdt1 container)
    {
      // The count is read before and after the change, so the event fires only when the number of
      // running DTMs actually changed.
      int numberRunningDtms = this.DtmContainerCount;
      RemoveDisposingDtmContainer(container);
      if (numberRunningDtms != DtmContainerCount)
      {
          RaiseNumberOfRunningDtmsChangedEvent(DtmContainerCount);
      }
    }

    ///<summary>
    /// Called when the DTM is disposing
    ///</summary>
    ///<param name="container">The Dtm container disposing.</param>
    public void OnDtmContainerDisposing(DtmContainerFdt1 container)
    {
      int numberRunningDtms = this.DtmContainerCount;
      this.MoveDisposingDtmContainer(container);
      if (numberRunningDtms != DtmContainerCount)
      {
        RaiseNumberOfRunningDtmsChangedEvent(this.DtmContainerCount);
      }
    }

    ///<summary>
    /// Called when the DTM couldn't being disposed
    ///</summary>
    ///<param name="container">The Dtm container.</param>
    public void OnDtmContainerDisposingFailed(DtmContainerFdt1 container)
    {
        int numberRunningDtms = this.DtmContainerCount;
        this.MoveDisposingDtmContainerBack(container);
        if (numberRunningDtms != DtmContainerCount)
      {
        RaiseNumberOfRunningDtmsChangedEvent(this.DtmContainerCount);
      }
    }


    /// <summary>
    /// Disposes all DTMs running within the project.
    /// </summary>
    /// <param name="forced">If set to <c>true</c>, any errors that occur will be ignored; otherwise, DTM has take appropriate actions.</param>
    public void DisposeAllDtms(bool forced)
    {
      int oldNumberRunningDtms = DtmContainerCount;

      // Progress is computed as progress * 100 / step in integer arithmetic. Example: with 3 DTMs,
      // step is 8 and the first four reports are 0, 12, 25 and 37.
      int step = oldNumberRunningDtms + 5;
      int progress = 0;
      string message = FrameProjectResources.DTMContainerMng009;

      // If nothing is running and nothing is disposing, the method returns without logging or
      // progress events.
      lock (_containersLock)
      {
        if (this.DtmContainerCount <= 0 && this._disposingDtmContainers.Count <= 0)
        {
          return;
        }
      }

      // Containers that are only in the disposing list do not start the shutdown sequence; they are only awaited.
      if (this.DtmContainerCount <= 0)
      {
        foreach (var disposingDtmContainer in this.CloneDisposingDtmContainerList())
        {
          disposingDtmContainer.WaitWhileDisposing();
        }
        return;
      }

      LogEvent(LogEventTypeEnum.info, FrameProjectResources.ShutdownOfAllFDT1DtmsStarted);

      try
      {
        RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, progress++ * 100 / step, string.Empty, true);

        // First close all open user interfaces.
        CloseAllOpenUserInterfacesOfAllDtms(forced);

        RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, progress++ * 100 / step, "", true);

        // Set all DTMs running in offline mode.
        SetAllDtmsOffline(forced);

        RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, progress++ * 100 / step, "", true);

        // dispose all dtms that were not used. These dtms are still in the accessability list
        DisposeUnusedDtms(true);

          RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, progress++ * 100 / step, "", true);

        // Calculate the number of all dtms incl. children, grandchildren etc.
        step = DtmContainerCount + 5;

        // Order the containers by them dependency, first the dtms without childs.
        var dtmContainers = this.CloneDtmContainerList();
        // Disposal follows this order, so children are released before the DTMs they depend on.
        dtmContainers.Sort(CompareByActiveChildAndParent);

        // Dispose all the container.
        foreach (var dtmContainer in dtmContainers)
        {
          try
          {
            this.DisposeDtm(dtmContainer.DtmId, forced, true);
          }
          catch (Exception disposeException)
          {
            // Without forced, the first failure escapes and the outer catch rethrows it. With
            // forced, the failure is logged and the loop continues.
            if (!forced)
            {
              throw;
            }
            LogEvent(LogEventTypeEnum.exception, FrameProjectResources.DTMContainerMng011, disposeException);
          }
        }
        // This waits for every container still disposing, including ones started by earlier calls,
        // before the method completes.
        var disposingDtmContainers = this.CloneDisposingDtmContainerList();
        foreach (var disposingDtmContainer in disposingDtmContainers)
        {
            disposingDtmContainer.WaitWhileDisposing();
        }
      }
      catch (Exception exception)
      {
        if (!forced)
        {
          throw;
        }

        LogEvent(LogEventTypeEnum.exception, FrameProjectResources.DTMContainerMng003, exception);
      }
      finally
      {
        // The running-count event fires only on a change, but the final 100 % progress is always
        // reported.
        if (oldNumberRunningDtms != DtmContainerCount)
        {
          RaiseNumberOfRunningDtmsChangedEvent(DtmContainerCount);
        }

        RaiseProgressEvent(ProgressEventArgs.ProgressType.disposing, 100, "", true);
      }

      LogEvent(LogEventTypeEnum.info, FrameProjectResources.DTMContainerMng002);
    }

    /// <summary>
    /// Gets the DtmListItem with the specified dtm id.
    /// </summary>
    /// <param name="dtmId">The dtm id.</param>
    /// <returns>
    /// the DtmListItem of the specified dtm id; <c>null</c> if No DtmListItem with the specified dtm id can be found.
    /// </returns>
    public IDTMListItem GetDtmListItem(string dtmId)
    {
      try
      {
        // An unknown id throws ArgumentOutOfRangeException, which is turned into a null result.
        IDTMListItem dtmListItem = _frameProject.DTMs[dtmId];
        return dtmListItem;
      }
      catch (ArgumentOutOfRangeException)
      {
      }
      return null;
    }

    /// <summary>
    /// Disposes all DTMs running within the project that can be disposed.
    /// </summary>
    /// <param name="disposeAllUnusedDtms">
    /// If set to true then all running unused DTMs are disposed.
    /// If set to false then when there is no enough running DTMs and the Settings.RunningDTMLimit is exceeded then
    /// the next start of a new DTM will dispose unused DTMs.
    /// DTMs that are connected to a protocol, IPL editor or IPL manipulator are considered to be used and will not be disposed.
    /// </param>
    public void DisposeUnusedDtms(bool disposeAllUnusedDtms)
    {
      if (disposeAllUnusedDtms)
      {
        DisposeUnusedDtmsImpl(true);
      }
      else
      {
        // With false, nothing is disposed here. Only a flag is set, and the collection thread acts
        // on it on a later tick once the block time has passed.
        _dtmCollectionRequested = true;
      }
    }

    /// <summary>
    /// Disposes all DTMs running within the project that can be disposed.
    /// </summary>
    /// <param name="disposeAllUnusedDtms">
    /// If set to true then all running unused DTMs are disposed.
    /// If set to false then when there is no enough running DTMs and the Settings.RunningDTMLimit is exceeded then
    /// the next start of a new DTM will dispose unused DTMs.
    /// DTMs that are connected to a protocol, IPL editor or IPL manipulator are considered to be used and will not be disposed.
    /// </param>
    private void DisposeUnusedDtmsImpl(bool disposeAllUnusedDtms)
    {
        // When the lifetime controller refuses collection, the request is kept pending so the
        // collection thread tries again.
        if (!_frameProject.DtmLifeTimeController.CouldCollectUnusedDtms)
        {
            _dtmCollectionRequested = true;
            return;
        }
        // To prevent race conditions
        // Will automatically reset when releasing the lock.
        if (_isDisposingUnusedDtms.CheckAndSet())
        {
            return;
        }

        try
        {
            // The limit is exceeded only when the count is strictly above it. Example: with a
            // limit of 20, 20 containers do not trigger collection and 21 do.
            bool reachedLimitOfStartedDtms = DtmContainerCount > _limitStartedDtms;
            if (!reachedLimitOfStartedDtms && !disposeAllUnusedDtms)
            {
                return;
            }

            if (DtmContainerCount <= 0)
            {
                return;
            }
            var synchronization = IocContainer.Resolve<ISynchronizationContext>();
            // Inside a possibly nested message loop, collection is deferred to the collection
            // thread instead of running now.
            if (synchronization != null && synchronization.IsPotentiallyNested())
            {
                _dtmCollectionRequested = true;
                return;
            }

            if (reachedLimitOfStartedDtms)
            {
                string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.DTMContainerMng006, _limitStartedDtms, DtmContainerCount);
                LogEvent(LogEventTypeEnum.info, message);
            }
            LogEvent(LogEventTypeEnum.info, FrameProjectResources.DTMContainerMng012);

            DisposeUnusedDtmsJob disposeJob = new DisposeUnusedDtmsJob(_limitStartedDtms);
            // run the job for all dtms
            var dtmContainers = this.CloneDtmContainerList();
            // The job receives a snapshot, so containers that move to the disposing list during
            // the job do not disturb the enumeration.
            disposeJob.Execute(dtmContainers.Cast<IDtmLifeTime>(), disposeAllUnusedDtms);

            RaiseNumberOfRunningDtmsChangedEvent(this.DtmContainerCount);

            string info = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.DTMContainerMng007, DtmContainerCount);
            LogEvent(LogEventTypeEnum.info, info);
        }
        catch (DTMDisposeException)
        {
            return;
        }
        finally
        {
            _isDisposingUnusedDtms.Reset();
        }
    }


    /// <summary>
    /// Sets the language of all DTMs.
    /// </summary>
    /// <param name="culture">The culture.</param>
    public void ChangeCulture(CultureInfo culture)
    {
      if (culture == null)
      {
        throw new ArgumentNullException(nameof(culture));
      }

      // The culture is stored first so that containers created after this call also start with the
      // new language.
      _culture = culture;

      var dtmContainers = this.CloneDtmContainerList();
      foreach (var dtmContainer in dtmContainers)
      {
          // Between the snapshot and this point a container may have moved to the disposing list.
          // Such containers are skipped.
          lock (_containersLock)
        {
            if (!_dtmContainers.ContainsKey(dtmContainer.DtmId))
            {
              continue;
            }
        }

        dtmContainer.SetDtmLanguage(_culture);
        dtmContainer.SetSystemGuiLabel();
      }
    }

    /// <summary>
    /// Load the DTM if required at the get_Parent() method
    /// ISSPR is sends a get_Parent request at the first connection so that  
    /// the DTM-IPL structure can be determined for the FDT project configuration
    /// </summary>
    /// <param name="dtmId">The dtm id.</param>
    public DtmContainerHolder LoadDtmForGettingParent(string dtmId)
    {
        // If the DTM is already loaded it is returned directly. Otherwise LoadDtm repeats the
        // lookup under its own lock.
        return this.TryGetDtmContainer(dtmId) ?? this.LoadDtm(dtmId);
    }

    /// <summary>
    /// For testing with a mock object the TestMockProgID is used.
    /// </summary>
    [System.Diagnostics.Conditional("DEBUG")]
    private static void CheckAndPrepareForTest(string dtmProgId, DtmStateMachineFdt1 dtmContainer)
    {
        if (dtmProgId == "DTMTestMockProgID")
        {
            dtmContainer.SetDtmTestMock(ParametrizableDtmTestMockHelper.Dtm);
        }
        return;
    }

    #endregion

    #region Private methods

    /// <summary>Compares the by active child and parent.</summary>
    /// <param name="x">The container x used for comparing</param>
    /// <param name="y">The container y used for comparing</param>
    /// <returns>
    ///   A negative value if x is ordered before y, zero if equal, otherwise a positive value
    /// </returns>
    private static int CompareByActiveChildAndParent(DtmContainerFdt1 x, DtmContainerFdt1 y)
    {
        // Null containers sort last. Two nulls compare as equal.
        if (x == null)
        {
            if (y != null)
            {
                return 1;
            }

            return 0;
        }

        if (y == null)
        {
            return -1;
        }

        // HasActiveChild is a bool, and false sorts before true, so containers with no active
        // child come first. On a tie the operands are swapped, so a container with an active
        // parent comes before one without. Example: a leaf under a loaded parent (false, true)
        // sorts before a lone top-level DTM (false, false), and both sort before a parent that
        // still has an active child (true, …).
        int xx = x.HasActiveChild.CompareTo(y.HasActiveChild);
        if (xx == 0)
        {
            return y.HasActiveParent.CompareTo(x.HasActiveParent);
        }

        return xx;
    }

    /// <summary>Creates a new instance of a DTM container.</summary>
    /// <returns>the created instance</returns>
    private DtmContainerFdt1 CreateDtmContainer()
    {
        // The container is created with the current culture and data access mode, but it is not
        // yet registered in the dictionary.
        return new DtmContainerFdt1(this, _dtmThreadingModel, DataAccessMode, _culture);
    }

    ///<summary>
    /// Add a Dtm container to the list of containers.
    ///</summary>
    ///<param name="dtmContainer">The dtm container.</param>
    ///<param name="dtmId">The dtm id.</param>
    private void AddDtmContainer(DtmContainerFdt1 dtmContainer, string dtmId)
    {
        lock (_containersLock)
        {
            // Dictionary.Add throws ArgumentException when the id is already present. The
            // dictionary and the key list are updated together under the same lock.
            _dtmContainers.Add(dtmId, dtmContainer);
            dtmContainer.ActiveStateChanged += HandleDtmContainerActiveStateChanged;
            _dtmContainerKeys.Add(dtmId);
        }
    }


    ///<summary>
    /// Remove a dtm container.
    ///</summary>
    ///<param name="dtmId">The dtm id.</param>
    private void RemoveDtmContainer(string dtmId)
    {
      lock (_containersLock)
      {
          DtmContainerFdt1 container;
          if (_dtmContainers.TryGetValue(dtmId, out container))
        {
            container.ActiveStateChanged -= HandleDtmContainerActiveStateChanged;
            _dtmContainers.Remove(dtmId);
        }
        // This runs even when the dictionary had no entry, so an id left only in the key list is
        // still removed.
        if (_dtmContainerKeys.Contains(dtmId))
        {
            _dtmContainerKeys.Remove(dtmId);
        }
      }
    }

    private void RemoveDisposingDtmContainer(DtmContainerFdt1 container)
    {
        lock (this._containersLock)
        {
            if (this._disposingDtmContainers.Contains(container))
            {
                this._disposingDtmContainers.Remove(container);
            }
        }
    }

    private void MoveDisposingDtmContainerBack(DtmContainerFdt1 container)
    {
        lock (this._containersLock)
        {
            // The container goes back into the dictionary only if it is in the disposing list,
            // which avoids a duplicate-key Add for a container that never left.
            if (this._disposingDtmContainers.Contains(container))
            {
                this._dtmContainers.Add(container.DtmId, container);
                container.ActiveStateChanged += HandleDtmContainerActiveStateChanged;
                this._disposingDtmContainers.Remove(container);
            }
            // The key list is restored independently, so it ends up holding the id exactly once.
            if (!this._dtmContainerKeys.Contains(container.DtmId))
            {
                this._dtmContainerKeys.Add(container.DtmId);
            }
        }
    }

    private void MoveDisposingDtmContainer(DtmContainerFdt1 container)
    {

        lock (this._containersLock)
        {
            // Only a container still registered as running is moved. A second disposing
            // notification for the same container leaves the lists unchanged.
            if (this._dtmContainers.ContainsValue(container))
            {
                this._disposingDtmContainers.Add(container);
                container.ActiveStateChanged -= HandleDtmContainerActiveStateChanged;
                this._dtmContainers.Remove(container.DtmId);
            }
            if (this._dtmContainerKeys.Contains(container.DtmId))
            {
                _dtmContainerKeys.Remove(container.DtmId);
            }
        }
    }

    ///<summary>
    /// Raises the progress event.
    ///</summary>
    ///<param name="progressType">The progress type.</param>
    ///<param name="progress">The progress.</param>
    ///<param name="message">The message.</param>
    ///<param name="show">if set to <c>true</c> [show].</param>
    private void RaiseProgressEvent(ProgressEventArgs.ProgressType progressType, int progress, string message, bool show)
    {
      // The delegate is copied first, so a handler removed on another thread cannot make the
      // invocation fail on null.
      ProgressEventHandler progressEventHandler = Progress;
      if (progressEventHandler == null)
      {
        return;
      }

      ProgressEventArgs eventArgs = new ProgressEventArgs(progressType, progress, message, show);
      progressEventHandler(this, eventArgs);
    }

    ///<summary>
    /// Raises the NumberOfRunningDtmsChanged event.
    ///</summary>
    ///<param name="runningDtms">The new number of running dtms.</param>
    private void RaiseNumberOfRunningDtmsChangedEvent(int runningDtms)
    {
        DTMRunningChangedHandler running = NumberOfRunningDtmsChanged;
        if (running != null)
        {
            running(this, runningDtms);
        }
    }

    ///<summary>
    /// Closes all user interfaces of all instances of the DTM.
    ///</summary>
    ///<param name="forced">if set to true all open modal dialog boxes
    /// are closed and open exclusive user interfaces are closed.</param>
    private void CloseAllOpenUserInterfacesOfAllDtms(bool forced)
    {
        var dtmContainers = this.CloneDtmContainerList();

        foreach (var dtmContainer in dtmContainers)
        {
            dtmContainer.CloseAllOpenedUserInterfaces(forced);
        }
    }

    private void SetAllDtmsOffline(bool forced)
    {
        var topology = _frameProject.Topology;
        List<DtmContainerFdt1> dtmContainers = CloneDtmContainerList();
        foreach (DtmContainerFdt1 dtm in dtmContainers)
        {
            // This relies on the enum order: only states from CommDown upward are switched
            // offline.
            if (dtm.DtmState >= DTMStateMachineEnum.CommDown)
            {
                topology.SetDtmOffline(dtm.DtmId, forced);
            }
        }
    }

    private void Dispose()
    {
      // Setting the event makes the collection thread leave its loop at its next wait, so it stops
      // posting new work.
      _stopCollectionThreadEvent.Set();
      if (_dtmApartment != null)
      {
        _dtmApartment.Dispose();
        _dtmApartment = null;
      }
      this.SurrogateManager.Dispose();
      // This asks COM to unload DLLs that no longer have objects in use, after the DTMs have been
      // released (COM, Windows only).
      if (System.Environment.OSVersion.Platform == System.PlatformID.Win32NT)
        Ole32WinApi.CoFreeUnusedLibraries();
    }

    #endregion

    /// <summary>
    /// Handle the event when a DTM container changes its active state
    /// </summary>
    /// <param name="sender">The dtmContainer sending the event.</param>
    /// <param name="args">The event arguments.</param>
    private void HandleDtmContainerActiveStateChanged(object sender, ActiveStateChangedArguments args)
    {
      // A container becoming inactive only queues a collection request. Nothing is disposed
      // synchronously inside the event.
      if (!args.IsActive)
      {
        DisposeUnusedDtms(false);
      }
    }

    /// <summary>
    /// Doing a thread safe final dispose of the dtm containers.
    /// </summary>
    public void FinalDisposeContainers()
    {
        // Overlapping calls, from the collection thread's posts or elsewhere, are skipped while
        // one is running.
        if (_isInFinalDisposeContainers.CheckAndSet())
        {
            return;
        }
        try
        {
            
            List<DtmContainerFdt1> containersOfDtmsToBeDisposed = new List<DtmContainerFdt1>();
            // A snapshot is taken under the lock. CheckAndFinalizeContainer can lead to
            // OnDtmContainerDisposed, which removes entries from _disposingDtmContainers.
            lock (_containersLock)
            {
                foreach (var disposingContainer in this._disposingDtmContainers)
                {
                    containersOfDtmsToBeDisposed.Add(disposingContainer);
                }
            }

            foreach (var containerOfDtmToBeDisposed in containersOfDtmsToBeDisposed)
            {
                containerOfDtmToBeDisposed.CheckAndFinalizeContainer();
            }
        }
        finally
        {
            _isInFinalDisposeContainers.Reset();
        }
    }

    #region IDtmContainerManagerFdt1 (the containers and list items address the DTMs by their system tag)

    /// <summary>The threading model of the FDT 1.2 DTMs of a project (setting DTMThreadingModel).</summary>
    internal static DTMThreadingModelEnum GetFdt1ThreadingModel(IRuntimeFrameSettings settings, DTMThreadingModelEnum defaultModel)
    {
      return settings.GetEnumSetting(DllSettingConstants.DtmThreadingModel, defaultModel);
    }

    /// <summary>The threading model of the FDT 1.2 DTMs started by the catalog update (setting DTMCatalogUpdateThreadingModel).</summary>
    internal static DTMThreadingModelEnum GetFdt1CatalogUpdateThreadingModel(IRuntimeFrameSettings settings, DTMThreadingModelEnum defaultModel)
    {
      return settings.GetEnumSetting(DllSettingConstants.DtmCatalogUpdateThreadingModel, defaultModel);
    }

    public IEnvironment Environment
    {
      get { return _environment; }
    }

    public IDtmRuntimeProject FrameProject
    {
      get { return _frameProject; }
    }

    public IChildDtmEventDispatcher ChildDtmEventDispatcher
    {
      get { return _childDtmEventDispatcher ?? (_childDtmEventDispatcher = new ChildDtmEventDispatcher(this, "ChildDtmEventDispatcherFdt1")); }
    }

    /// <summary>Pushes the next collection of unused DTMs back while a topology change is running.</summary>
    public void PostponeDtmCollection()
    {
      BlockDtmCollection();
    }

    public DtmContainerHolder LoadDtm(Guid dtmSystemTag)
    {
      return LoadDtm(GuidConverter.GuidToString(dtmSystemTag));
    }

    public DtmContainerFdt1 LoadDtm(Guid dtmSystemTag, DTMStateMachineEnum dtmState, FDTVersion fdtVersion)
    {
      return LoadDtm(GuidConverter.GuidToString(dtmSystemTag), dtmState, fdtVersion);
    }

    public string StartNewDtm(IDtmData data, IDtmContainerFdt1 dtmContainer, DTMStateMachineEnum dtmState, FDTVersion fdtVersion)
    {
      return StartNewDtm(data, (DtmContainerFdt1)dtmContainer, dtmState, fdtVersion);
    }

    public DtmContainerHolder TryGetDtmContainer(Guid dtmSystemTag)
    {
      return TryGetDtmContainer(GuidConverter.GuidToString(dtmSystemTag));
    }

    public DtmContainerHolder LoadDtmForGettingParent(Guid dtmSystemTag)
    {
      return LoadDtmForGettingParent(GuidConverter.GuidToString(dtmSystemTag));
    }

    public bool IsDtmActive(Guid dtmSystemTag)
    {
      return IsDtmActive(GuidConverter.GuidToString(dtmSystemTag));
    }

    public bool IsDtmBusy(Guid dtmSystemTag)
    {
      using (var holder = TryGetDtmContainer(dtmSystemTag))
      {
        return holder != null && holder.DtmContainer.IsBusy;
      }
    }

    public void SetDtmOnline(Guid dtmSystemTag, ICommChannelContainer commContainer, Fdt.Dtm.ConnectMode connectMode, Fdt.Dtm.DeviceTypeCheckMode deviceTypeCheckMode)
    {
      // FDT 1.2 DTMs know neither connect modes nor device type checks.
      SetDtmOnline(GuidConverter.GuidToString(dtmSystemTag), commContainer);
    }

    public void SetDtmOffline(Guid dtmSystemTag, bool force)
    {
      SetDtmOffline(GuidConverter.GuidToString(dtmSystemTag), force);
    }

    public void DisposeDtm(Guid dtmSystemTag, bool forced, bool callPrepareToRelease)
    {
      DisposeDtm(GuidConverter.GuidToString(dtmSystemTag), forced, callPrepareToRelease);
    }

    public void SetSystemGuiLabel(Guid dtmSystemTag)
    {
      TryGetDtmAndExecute(GuidConverter.GuidToString(dtmSystemTag), container => container.SetSystemGuiLabel());
    }

    void IDtmContainerManagerBase.CloseAllOpenUserInterfacesOfAllDtms(bool forced)
    {
      CloseAllOpenUserInterfacesOfAllDtms(forced);
    }

    public void DisposeUnusedDtms(bool disposeAllUnusedDtms, IReadOnlyList<string> dtmsToExclude)
    {
      DisposeUnusedDtms(disposeAllUnusedDtms);
    }

    public FuncResult<TResult> LoadDtmAndExecute<TResult>(Guid dtmSystemTag, Func<IDtmContainerFdt1, TResult> function)
    {
      return LoadDtmAndExecute<TResult>(GuidConverter.GuidToString(dtmSystemTag), container => function(container));
    }

    internal void LoadDtmAndExecute(Guid dtmSystemTag, Action<IDtmContainerFdt1> action)
    {
      LoadDtmAndExecute(GuidConverter.GuidToString(dtmSystemTag), container => action(container));
    }

    internal void TryGetDtmAndExecute(Guid dtmSystemTag, Action<IDtmContainerFdt1> action, Action actionAlt)
    {
      TryGetDtmAndExecute(GuidConverter.GuidToString(dtmSystemTag), container => action(container), actionAlt);
    }

    public IDTMListItem GetDtmListItem(Guid dtmSystemTag)
    {
      return GetDtmListItem(GuidConverter.GuidToString(dtmSystemTag));
    }

    public void OnDtmContainerDisposed(IDtmContainerFdt1 container)
    {
      OnDtmContainerDisposed((DtmContainerFdt1)container);
    }

    /// <summary>Saves the data of the running DTMs (all of them, or only the changed ones) and reports the progress.</summary>
    public StringBuilder SaveAllDtms(bool saveAll, Action<string, int> progressCallback)
    {
      var errors = new StringBuilder();
      var dtmContainers = CloneDtmContainerList();
      for (int i = 0; i < dtmContainers.Count; i++)
      {
        var dtmContainer = dtmContainers[i];
        progressCallback?.Invoke(dtmContainer.DtmId, dtmContainers.Count == 0 ? 100 : i * 100 / dtmContainers.Count);
        try
        {
          if (saveAll || dtmContainer.IsDirty())
          {
            dtmContainer.SaveDtm();
          }
        }
        catch (Exception e)
        {
          errors.AppendLine(dtmContainer.DtmId + ": " + e.Message);
        }
      }

      return errors;
    }

    #endregion
  }
}
