using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using Fdt.Communication;
using Fdt.Dtm.Functions;
using Fdt.Frame;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.ImportExport;
using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.LogbookManagement;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.FdtVersioning;

namespace MelmeNix.Runtime.ComponentImplementation.Project
{
  /// <summary>
  /// List of DTMItems (DTMListItems)
  /// </summary>
  internal class DtmList : BaseAspectsCore, IDtmRuntimeDtmList, IDTMList, IDtmListFdt1, IDtmListFdt2, IDtmListFdt3
  {
    #region [Section 1] private member

    private readonly DTMListEvents dtmListEvents; // "Eigene" FDT-Events bereitstellen!!!!
    private readonly FrameProject loadedProject; // Handle des aktuell geladenen FDTProjektes

    // Jede über IDTMList.Add hinzugefügte DTM wird hier eingetragen. Beim Löschen der DTM wird sie hier wieder entfernt.
    private readonly SortedList<Guid, IDtmRuntimeListItem> dtmItems;
    private readonly object syncRoot; // Objekt auf das die Lock-Anweisung angewandt wird
    private readonly IDtmLifeTimeController dtmLifeTimeController; // Hilfsklasse zum Koordinieren der DTM-Speicherlebenszeit

    #endregion

    #region [Section 2] Contructors

    /// <summary>
    /// Standard-Kontruktor
    /// </summary>
    /// <param name="frameProject"></param>
    public DtmList(FrameProject frameProject) : base(frameProject)
    {
      // Objektreferenzen initialisieren
      loadedProject = frameProject;

      dtmItems = new SortedList<Guid, IDtmRuntimeListItem>();
      syncRoot = new object();
      dtmListEvents = new DTMListEvents();
      dtmLifeTimeController = loadedProject.DtmLifeTimeController;
    }

    #endregion

    #region [Section 3] public member (Interface member)

    /// <summary>
    /// Indicates whether there is a DTM in the project that is beeing currently handled by the DTM Container Manager.
    /// </summary>
    /// <value></value>
    public bool HasRunningDtm => loadedProject.DtmContainerManager.HasRunningDtm;

    /// <summary>
    /// Enables or disables memory optimization automatic from outside the Runtime. This flag can be combined with other memory optimization flags internally.
    /// </summary>
    /// <remarks>Advanced feature.</remarks>
    /// <value></value>
    public bool IsMemoryOptimizationEnabled
    {
      get => dtmLifeTimeController.IsMemoryOptimizationExternallyEnabled;
      set => dtmLifeTimeController.IsMemoryOptimizationExternallyEnabled = value;
    }

    /// <summary>
    /// This method gets the list events.
    /// </summary>
    public IDtmListEvents Events => dtmListEvents;

    /// <summary>
    /// This method gets the topology.
    /// </summary>
    public IDtmRuntimeTopology Topology => (DtmTopology) loadedProject.Topology;

    /// <summary>
    /// This method returns whether the frame has a GUI or not.
    /// </summary>
    public bool FrameHasGui => loadedProject.FrameHasGui;

    /// <summary>
    /// This property indicates the <see cref="IDTMListItem"/> at the specified index.
    /// </summary>
    /// <exception cref="ArgumentNullException">if the specified DTM identifier is null.</exception>
    /// <param name="id"></param>
    public IDTMListItem this[string id]
    {
      get
      {
        if (id == null)
        {
          throw new ArgumentNullException(nameof(id), RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId);
        }

        var sysTag = GuidConverter.StringToGuid(id);
        return this[sysTag];
      }
    }

    /// <summary>
    /// This method indices the <see cref="IDtmRuntimeListItem"/> with the specified GUID.
    /// </summary>
    /// <param name="id"></param>
    public IDtmRuntimeListItem this[Guid id]
    {
      get
      {
        // Lookups by system tag and changes to the list all share lock syncRoot, so a reader never sees
        // a half-finished Add or Remove.
        lock (syncRoot)
        {
          // A missing id raises ArgumentOutOfRangeException, not KeyNotFoundException; RemoveDTM
          // and the event handlers depend on this.
          if (!dtmItems.ContainsKey(id))
          {
            throw new ArgumentOutOfRangeException(nameof(id), FrameProjectResources.DTMList005);
          }

          var dtmItem = dtmItems[id];
          return dtmItem;
        }
      }
    }

    /// <summary>
    /// This method indices the <see cref="IDTMListItem"/> with the specified index.
    /// </summary>
    /// <param name="i"></param>
    public IDTMListItem this[int i]
    {
      get
      {
        try
        {
          lock (syncRoot)
          {
            // Values is sorted by GUID, not by insertion order, so an index changes whenever a DTM
            // with a smaller GUID is added or removed.
            var dtm = dtmItems.Values[i];
            return dtm;
          }
        }
        catch (Exception ex)
        {
          // An index outside 0..Count-1 is reported as a RuntimeFrameException carrying the
          // DTMList005 text.
          throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMList005, ex);
        }
      }
    }
  
    /// <summary>
    /// This method adds a new DTM to the project.
    /// </summary>
    /// <exception cref="ArgumentNullException">thrown if dtmTypeInfo is null.</exception>
    /// <param name="dtmTypeInfo">The given identification information about the DTM to add.</param>
    public IDTMListItem AddDtm(ITypeInfoProvider dtmTypeInfo)
    {
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));

      // A new GUID is generated for every call, so the duplicate check in the overload below will
      // not fail in practice.
      var guidId = Guid.NewGuid();
      var strId = GuidConverter.GuidToString(guidId);
      return AddDtm(dtmTypeInfo, strId);
    }

    /// <summary>
    /// This method adds a new DTM with an already created identifier to the project.
    /// </summary>
    /// <exception cref="ArgumentNullException">if one argument is null.</exception>
    /// <exception cref="ArgumentException">thrown if DtmId is not of Guid format e.g. not parseable as GUID.</exception>
    /// <exception cref="InvalidOperationException">if a Frame with given DtmId already exists.</exception>
    /// <param name="dtmTypeInfo">Identification info about the DTM to add.</param>
    /// <param name="dtmId">DTM identifier to use for the new DTM.</param>
    public IDTMListItem AddDtm(ITypeInfoProvider dtmTypeInfo, string dtmId)
    {
      // Validate arguments:
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));
      if (dtmId == null)
        throw new ArgumentNullException(nameof(dtmId));
      if (!GuidConverter.CheckGuidFormat(dtmId))
        throw new ArgumentException(RuntimeFrameResources.EX_InvalidGUIDStringFormat);
      // The Contains check and the later Add do not run under one lock. Two calls with the same id
      // at the same time can both pass the check, and the second dtmItems.Add then throws.
      if (Contains(dtmId))
      {
        var msg = string.Format(RuntimeFrameResources.InvalidOperationExceptionAddExistingDtm, dtmId);
        throw new InvalidOperationException(msg);
      }

      // Create resource for DTM in database and temp folder:
      var storageObj = loadedProject.ProjectData.AddDtmData(dtmId);
      return AddDtmWithDataHelper(dtmTypeInfo, storageObj);
    }

    /// <summary>
    /// This method is a helper function for adding a DTM.
    /// </summary>
    /// <exception cref="ArgumentNullException">thrown if dtmTypeInfo or ioData is null.</exception>
    /// <exception cref="RuntimeFrameException">thrown if the DTM could not be created or started.</exception>
    /// <param name="dtmTypeInfo"></param>
    /// <param name="ioData"></param>
    private IDTMListItem AddDtmWithDataHelper(ITypeInfoProvider dtmTypeInfo, IDtmData ioData)
    {
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));
      if (ioData == null)
        throw new ArgumentNullException(nameof(ioData));

      var dtmId = ioData.DtmId;

      try
      {
        // Create a DTM instance with the frame implementation of the IHostStorage and IDtmEngineeringStorage interfaces.
        // This is required because the FDT 1.2 DTM may perform dataset operations in the InitNewDevice operation.
        var dtmListItem = IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>().CreateDtmListItem(ioData, dtmTypeInfo);

        // The list must know about its new item before the DTM is initialized
        // since many callbacks during the initialization rely on retrieving
        // the newly created entry, e.g. OnDTMChanged of the FDT 1.2 standard.
        lock (syncRoot)
          dtmItems.Add(ioData.SystemTag, dtmListItem);

        // Expand the topology already now to make the DTM visible to the FDTTopologyService/IDtmProxy.GetParentNodes.
        loadedProject.RuntimeTopology.AddPreliminaryDtmNode(dtmId);

        // Initialize the DTM and insert its information in the database
        dtmListItem.StartNewDtm();
        return dtmListItem;
      }
      catch (Exception ex)
      {
        // ioData.DtmId has already been read once, so it is only null if the storage object
        // returned a null id.
        if (dtmId != null)
        {
          // Cleanup, but ignore exceptions that might occur while doing so.
          lock (syncRoot)
          {
            if (dtmItems.ContainsKey(ioData.SystemTag))
              dtmItems.Remove(ioData.SystemTag);
          }
          loadedProject.ProjectData.RemoveDtmData(dtmId);
          var topology = (DtmTopology) loadedProject.Topology;
          topology.FinalRemoveDtm(dtmId); // Resets type caching
        }

        throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMList006, ex);
      }
    }

    /// <summary>
    /// This method adds a new DTM to the project with data.
    /// </summary>
    /// <exception cref="ArgumentNullException">thrown if dtmTypeInfo is null.</exception>
    /// <param name="dtmTypeInfo">Identification info about the DTM to add.</param>
    /// <param name="dtmConfigurationBytes">A byte array containing DTM content which will be set directly after the DTM was created.</param>
    public IDTMListItem AddDtmWithData(ITypeInfoProviderFdt1 dtmTypeInfo, byte[] dtmConfigurationBytes)
    {
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));

      var guidId = Guid.NewGuid();
      var strId = GuidConverter.GuidToString(guidId);

      return AddDtmWithData(dtmTypeInfo, strId, dtmConfigurationBytes);
    }

    /// <summary>
    /// This method adds a new DTM with an already created identifier to the project.
    /// </summary>
    /// <exception cref="ArgumentNullException">if one argument is null.</exception>
    /// <exception cref="ArgumentException">thrown if DtmId is not of Guid format e.g. not parseable as GUID.</exception>
    /// <exception cref="InvalidOperationException">if a Frame with given DtmId already exists.</exception>
    /// <param name="dtmTypeInfo">Identification info about the DTM to add.</param>
    /// <param name="dtmId">DTM identifier to use for the new DTM.</param>
    /// <param name="dtmConfigurationBytes">A byte array containing DTM content which will be set directly after the DTM was created.</param>
    public IDTMListItem AddDtmWithData(ITypeInfoProviderFdt1 dtmTypeInfo, string dtmId, byte[] dtmConfigurationBytes)
    {
      // Validate arguments:
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));
      if (dtmId == null)
        throw new ArgumentNullException(nameof(dtmId));
      if (!GuidConverter.CheckGuidFormat(dtmId))
        throw new ArgumentException(RuntimeFrameResources.EX_InvalidGUIDStringFormat);
      if (Contains(dtmId))
      {
        var msg = string.Format(RuntimeFrameResources.InvalidOperationExceptionAddExistingDtm, dtmId);
        throw new InvalidOperationException(msg);
      }

      // Create resource for DTM in database and temp folder:
      var storageObj = loadedProject.ProjectData.AddDtmData(dtmId);

      // Configure objects
      // This must happen before the DTM is initialized, whích occurs in AddDtmWithDataHelper:
      // the FDT1.2 DTM may open the datasets during InitNewDevice.
      storageObj.WriteFdt1Dataset(dtmConfigurationBytes);

      return AddDtmWithDataHelper(dtmTypeInfo, storageObj);
    }

    /// <summary>
    /// This method adds a new DTM to the project with data.
    /// </summary>
    /// <exception cref="ArgumentNullException">thrown if dtmTypeInfo is null.</exception>
    /// <param name="dtmTypeInfo">The given identification information about the DTM to add.</param>
    /// <param name="dataSubsetProvider">A collection of DataSubsetProviders providing data to set to the persistent storage.</param>
    public IDTMListItem AddDtmWithData(ITypeInfoProviderFdt2 dtmTypeInfo, Guid topologyDtmFormatId,
      IEnumerable<DataSubsetProvider> dataSubsetProvider)
    {
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));

      var guidId = Guid.NewGuid();
      var strId = GuidConverter.GuidToString(guidId);

      return AddDtmWithData(dtmTypeInfo, strId, topologyDtmFormatId, dataSubsetProvider);
    }

    /// <summary>
    /// This method adds a new DTM with an already created identifier to the project.
    /// </summary>
    /// <exception cref="ArgumentNullException">if one argument is null.</exception>
    /// <exception cref="ArgumentException">thrown if DtmId is not of Guid format e.g. not parseable as GUID.</exception>
    /// <exception cref="InvalidOperationException">if a Frame with given DtmId already exists.</exception>
    /// <param name="dtmTypeInfo">Identification info about the DTM to add.</param>
    /// <param name="dtmId">DTM identifier to use for the new DTM.</param>
    /// <param name="dataSubsetProvider">A collection of DataSubsetProviders providing data to set to the persistent storage.</param>
    public IDTMListItem AddDtmWithData(ITypeInfoProviderFdt2 dtmTypeInfo, string dtmId, Guid topologyDtmFormatId,
      IEnumerable<DataSubsetProvider> dataSubsetProvider)
    {
      // Validate arguments:
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));
      if (dtmId == null)
        throw new ArgumentNullException(nameof(dtmId));
      if (!GuidConverter.CheckGuidFormat(dtmId))
        throw new ArgumentException(RuntimeFrameResources.EX_InvalidGUIDStringFormat);
      if (Contains(dtmId))
      {
        var msg = string.Format(RuntimeFrameResources.InvalidOperationExceptionAddExistingDtm, dtmId);
        throw new InvalidOperationException(msg);
      }

      // Create resource for DTM in database and temp folder:
      var storageObj = loadedProject.ProjectData.AddDtmData(dtmId);

      // Write data into storage before DTM initialization:
      AddDtmProvidedDataWriteCommon(topologyDtmFormatId, dataSubsetProvider, storageObj);

      // Configure objects
      return AddDtmWithDataHelper(dtmTypeInfo, storageObj);
    }

    /// <summary>
    /// This method adds a new DTM to the project with data.
    /// </summary>
    /// <exception cref="ArgumentNullException">thrown if dtmTypeInfo is null.</exception>
    /// <param name="dtmTypeInfo">The given identification information about the DTM to add.</param>
    /// <param name="dataSubsetProvider">A collection of DataSubsetProviders providing data to set to the persistent storage.</param>
    public IDTMListItem AddDtmWithData(ITypeInfoProviderFdt3 dtmTypeInfo, Guid topologyFormatId,
      IEnumerable<DataSubsetProvider> dataSubsetProvider)
    {
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));

      var guidId = Guid.NewGuid();
      var strId = GuidConverter.GuidToString(guidId);

      return AddDtmWithData(dtmTypeInfo, strId, topologyFormatId, dataSubsetProvider);
    }

    /// <summary>
    /// This method adds a new DTM with an already created identifier to the project.
    /// </summary>
    /// <exception cref="ArgumentNullException">if one argument is null.</exception>
    /// <exception cref="ArgumentException">thrown if DtmId is not of Guid format e.g. not parseable as GUID.</exception>
    /// <exception cref="InvalidOperationException">if a Frame with given DtmId already exists.</exception>
    /// <param name="dtmTypeInfo">Identification info about the DTM to add.</param>
    /// <param name="dtmId">DTM identifier to use for the new DTM.</param>
    /// <param name="dataSubsetProvider">A collection of DataSubsetProviders providing data to set to the persistent storage.</param>
    public IDTMListItem AddDtmWithData(ITypeInfoProviderFdt3 dtmTypeInfo, string dtmId, Guid topologyFormatId,
      IEnumerable<DataSubsetProvider> dataSubsetProvider)
    {
      // Validate arguments:
      if (dtmTypeInfo == null)
        throw new ArgumentNullException(nameof(dtmTypeInfo));
      if (dtmId == null)
        throw new ArgumentNullException(nameof(dtmId));
      if (!GuidConverter.CheckGuidFormat(dtmId))
        throw new ArgumentException(RuntimeFrameResources.EX_InvalidGUIDStringFormat);
      if (Contains(dtmId))
      {
        var msg = string.Format(RuntimeFrameResources.InvalidOperationExceptionAddExistingDtm, dtmId);
        throw new InvalidOperationException(msg);
      }

      // Create resource for DTM in database and temp folder:
      var storageObj = loadedProject.ProjectData.AddDtmData(dtmId);

      // Write data into storage before DTM initialization:
      AddDtmProvidedDataWriteCommon(topologyFormatId, dataSubsetProvider, storageObj);

      return AddDtmWithDataHelper(dtmTypeInfo, storageObj);
    }

    /// <summary>
    /// This method writes the given data (e.g. from PRM import) into the persistent storage.
    /// </summary>
    private static void AddDtmProvidedDataWriteCommon(Guid topologyFormatId,
      IEnumerable<DataSubsetProvider> dataSubsetProvider,
      IDtmData ioData)
    {
      var perstData = ioData.PersistentData;

      // All subsets are written inside one transaction, which is committed with
      // CloseTransaction(true). If a subset throws, the close is never reached and the transaction
      // stays open.
      perstData.StartTransaction();
      perstData.FormatId = topologyFormatId;

      // An empty provider still commits the FormatId, just with no instance data. A null provider
      // throws before anything is written, and the transaction started above stays open.
      foreach (var subSet in dataSubsetProvider)
      {
        // The descriptor is passed on only when it is non-empty. A null or empty descriptor
        // selects the Add overload that takes none.
        if (!String.IsNullOrEmpty(subSet.Descriptor))
          perstData.InstanceData.Add(subSet.Key, subSet.Data, subSet.Descriptor);
        else
          perstData.InstanceData.Add(subSet.Key, subSet.Data);
      }

      perstData.CloseTransaction(true);
    }

    /// <summary>
    /// This method gets the number of DTMs in the project.
    /// </summary>
    public int Count()
    {
      lock (syncRoot)
      {
        return dtmItems.Count;
      }
    }

    /// <summary>
    /// This method checks whether a DTM with a given id (string parseable as GUID) is contained in the DTM list.
    /// </summary>
    /// <exception cref="ArgumentNullException">if the DTM identifier is null.</exception>
    /// <exception cref="ArgumentException">if the DTM identifier is not a valid GUID string.</exception>
    /// <param name="dtmId"></param>
    public virtual bool Contains(string dtmId)
    {
      if (dtmId == null)
      {
        throw new ArgumentNullException(nameof(dtmId), RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId);
      }
      // The string is parsed inside the lock, so a malformed id throws while the lock is held; the
      // lock is still released on exit.
      lock (syncRoot)
      {
        var dtmSystemTag = GuidConverter.StringToGuid(dtmId); // Raises an exception if we have an invalid GUID string
        return dtmItems.ContainsKey(dtmSystemTag);
      }
    }

    public bool Contains(Guid id)
    {
      // The Guid is converted to a string and parsed back, so both overloads go through the same
      // path.
      return Contains(GuidConverter.GuidToString(id));
    }

    /// <summary>
    /// This method gets the major value of the last version of the DTM specification supported by the DTM with the specified identifier.
    /// </summary>
    /// <exception cref="InvalidOperationException">if no DTM with the specified id could be found.</exception>
    /// <param name="id"></param>
    public int GetFdtMajorVersion(Guid id)
    {
      lock (syncRoot)
      {
        if (!dtmItems.TryGetValue(id, out var itm))
        {
          var msg =
            string.Format(RuntimeFrameResources.InvalidOperationExceptionDtmInformationRequestedButDtmWasNotFound,
              id);
          throw new InvalidOperationException(msg);
        }

        return FdtVersions.GetMajor(itm);
      }
    }

    /// <summary>
    /// This method gets the type information for the DTM with the specified ID.
    /// </summary>
    /// <exception cref="InvalidOperationException">if no DTM with the specified id could be found.</exception>
    /// <param name="id"></param>
    public ITypeInfoProvider GetTypeInfo(Guid id)
    {
      lock (syncRoot)
      {
        if (!dtmItems.TryGetValue(id, out var itm))
        {
          var msg =
            string.Format(RuntimeFrameResources.InvalidOperationExceptionDtmInformationRequestedButDtmWasNotFound,
              id);
          throw new InvalidOperationException(msg);
        }

        return itm.DTMTypeInfo;
      }
    }

    // <summary>
    // This method gets a ReadOnlyCollection of DTMListItems containing all running DTMs.
    // </summary>
    public ReadOnlyCollection<IDTMListItem> GetRunningItems()
    {
      lock (syncRoot)
      {
        // Every state other than Offline counts as running. The result is a snapshot, so later
        // state changes do not show up in it.
        var items = dtmItems.Values.Where(x => x.DTMState != DTMStateEnum.Offline).Cast<IDTMListItem>().ToList();
        return items.AsReadOnly();
      }
    }

    #region Disposal

    /// <summary>
    /// This method disposes all created DTMs.
    /// </summary>
    /// <param name="save"></param>
    public void DisposeAllDTMs(bool save)
    {
      loadedProject.DtmContainerManager.DisposeAllDtms(save);
      // The forced collection is there so that released DTM objects are actually freed before this
      // method returns.
      Utility.ForceGcAndWait();
    }

    /// <summary>
    /// This method disposes all DTMs which are not being used by any other application instance.
    /// </summary>
    public void DisposeAllUnusedDTMs()
    {
      // A null keep-list means no DTM is exempt from disposal.
      DisposeUnusedDtms(null);
    }

    /// <summary>
    /// This method disposes unused DTMs which are not being used by any other application instance.
    /// </summary>
    public void DisposeUnusedDtms(IReadOnlyList<string> dtmIdsToKeep)
    {
      loadedProject.DtmContainerManager.DisposeUnusedDtms(true, dtmIdsToKeep);
    }

    /// <summary>
    /// This method disposes a specific DTM.
    /// </summary>
    /// <param name="dtmId">The identifier for the DTM to dispose.</param>
    /// <param name="save">True, if the DTM should be saved before it disposed.</param>
    public void DisposeDTM(string dtmId, bool save)
    {
      // This overload always disposes offline DTMs as well.
      DisposeDTM(dtmId, save, true); // Dispose offline DTMs, too
    }

    /// <summary>
    /// This method disposes a specific DTM.
    /// </summary>
    /// <exception cref="ArgumentException">thrown if DTM Id cannot be converted to GUID</exception>
    /// <exception cref="ArgumentOutOfRangeException">thrown if no DTM with the specified DTM system tag/GUID is found</exception>
    /// <param name="dtmId">The identifier for the DTM to dispose.</param>
    /// <param name="save">True, if the DTM should be saved before it disposed.</param>
    /// <param name="disposeOffline">TradInternalUse: disposing offline DTMs should never be done theoretically.</param>
    public void DisposeDTM(string dtmId, bool save, bool disposeOffline)
    {
      loadedProject.DtmContainerManager.DisposeDtm(GuidConverter.StringToGuid(dtmId), save, disposeOffline);
    }

    #endregion

    #region Export

    /// <summary>
    /// This method is used to export a DTM instance.
    /// </summary>
    /// <remarks>When using this method the default export details of a device will be exported. Use <see cref="ExportDtm(string, bool, ExportBehavior)"/>
    /// instead to have control over the details to export.</remarks>
    /// <param name="dtmId">A valid DTM ID.</param>
    /// <returns>A <see cref="DtmNode"/> structure containing the data retrieved from the DTM.</returns>
    public DtmNode ExportDTM(string dtmId)
    {
      var behavior = new ExportBehavior();
      return ExportDtm(dtmId, true, behavior);
    }

    /// <summary>
    /// This method is used to import a new DTM instance.
    /// </summary>
    /// <param name="dtmNode">The node structure containing the import data.</param>
    /// <returns>IDTMListItem The entry in the DTM List corresponding to the DTM that has been imported.</returns>
    /// <exception cref="ArgumentNullException">if the topology node is null.</exception>
    public IDTMListItem ImportDTM(DtmNode dtmNode)
    {
      if (dtmNode == null)
      {
        throw new ArgumentNullException(nameof(dtmNode));
      }

      // Importing a single node uses no parent, no predecessor and no channel, so the DTM is added
      // at the top level with a fresh stack of imported nodes.
      var importArguments = new ImportDtmNodeArguments(
        new ImportOverallArguments(null, true, 1, null),
        dtmNode, null, null, null, null, null, null, null);
      return ImportDtm(importArguments);
    }

    /// <summary>
    /// This method is used to import a new DTM instance.
    /// </summary>
    /// <param name="dtmNode">The node structure containing the import data.</param>
    /// <param name="importBehavior">This object provides in data the options that influence import behavior.
    /// In data and out data about the import operation, like detailed information about what cannot be imported due to errors or unknown content.</param>
    /// <returns>IDTMListItem The entry in the DTM List corresponding to the DTM that has been imported.</returns>
    /// <exception cref="ArgumentNullException">if the topology node is null.</exception>
    /// <exception cref="ArgumentNullException">if the import behavior is null.</exception>
    public IDTMListItem ImportDTM(DtmNode dtmNode, ImportBehavior importBehavior)
    {
      if (importBehavior == null)
      {
        throw new ArgumentNullException(nameof(importBehavior));
      }

      if (dtmNode == null)
      {
        throw new ArgumentNullException(nameof(dtmNode));
      }

      // Wrap the user information into the encapsulating structure for internal tracking.
      var overallArgs = new ImportOverallArguments(null, true, 1, importBehavior);
      var importArguments = new ImportDtmNodeArguments(
        overallArgs,
        dtmNode, null, null, null, null, null, null, null);
      return ImportDtm(importArguments);
    }

    /// <summary>
    /// Queries the type information provider Fdt2 or FDT1.2, if available for the device of the given node structure.
    /// </summary>
    public ITypeInfoProvider GetTypeInfoProvider(DtmNode dtmNode)
    {
      return IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>().CreateTypeInfoProvider(dtmNode, true);
    }

    /// <summary>
    /// This method removes a DTM from the project referred to by its system tag.
    /// </summary>
    /// <exception cref="InvalidDataAccessModeException">thrown if the current data access mode is not DataAccessModeEnum.ReadWrite</exception>
    /// <exception cref="ArgumentNullException">thrown if DTM system tag/GUID is null.</exception>
    /// <exception cref="ArgumentOutOfRangeException">thrown if no item with the specified DTM system tag/GUID is found in this list.</exception>
    /// <param name="dtmId">The identifier of the DTM.</param>
    /// <param name="disposeDevice">TradInternalUse: If true, then the corresponding DTMInstance will be disposed before it is removed.
    /// If false and the DTMInstance has already been removed. this is ignored.</param>
    public void RemoveDTM(string dtmId, bool disposeDevice)
    {
      // Remove DTM from project
      if (loadedProject.DataAccessMode != DataAccessModeEnum.ReadWrite)
      {
        // da Device-Operationen nicht zulässig, da der Benutzer überhaupt nicht auf das FDT-Project zugreifen darf.
        throw new InvalidDataAccessModeException(this, FrameProjectResources.DTMList001);
      }

      if (dtmId == null)
      {
        throw new ArgumentNullException(nameof(dtmId), FrameProjectResources.DTMList016);
      }

      try
      {
        // For a string id the item is never null: a missing id throws from the Guid indexer. The
        // null check below only matters if an override of that indexer returns null.
        var dtmListItem = this[dtmId]; // throws ARGUMENTNULLEXCEPTION/ARGUMENTOUTOFRANGEEXCEPTION/ARGUMENTEXCEPTION
        if (dtmListItem == null)
        {
          throw new ArgumentOutOfRangeException(nameof(dtmId), FrameProjectResources.DTMList016);
        }

        var itemBase = (DtmListItemBase) dtmListItem;
        var sysTag = itemBase.SystemTag;

        // The DTM is shut down before its list entry is removed, so callbacks it raises while
        // disposing can still find the item.
        itemBase.RemoveAndDisposeDtm(disposeDevice);

        lock (syncRoot)
        {
          dtmItems.Remove(sysTag);
        }

        var topology = (DtmTopology) loadedProject.Topology;
        topology.FinalRemoveDtm(dtmId);

        // Listeners are notified after the DTM has left the list and the topology, but before its
        // stored data is deleted. A listener calling Contains at this point gets false.
        dtmListEvents.OnDtmRemoved(this, dtmId);
        
        // Data is deleted last. If an earlier step throws, the stored data survives, and the error
        // comes back wrapped as DTMList007.
        loadedProject.ProjectData.RemoveDtmData(dtmId);
      }
      catch (Exception ex)
      {
        throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMList007, ex);
      }
    }

    #endregion

    #region Other

    /// <summary>
    /// This methods returns the enumerator.
    /// </summary>
    IEnumerator<IDTMListItem> IEnumerable<IDTMListItem>.GetEnumerator()
    {
      lock (syncRoot)
      {
        // The enumerator runs over a copy taken under the lock, so adding or removing items while
        // enumerating does not throw.
        return new List<IDTMListItem>(dtmItems.Values.ToArray()).GetEnumerator();
      }
    }

    /// <summary>
    /// This methods returns the enumerator.
    /// </summary>
    public IEnumerator GetEnumerator()
    {
      return ((IEnumerable<IDTMListItem>)this).GetEnumerator();
    }

    /// <summary>
    /// This method returns the DTM icon from the cache. If the icon is not available a new icon is created
    /// from the icon file.
    /// </summary>
    /// <exception cref="ArgumentNullException">thrown if type info argument is null.</exception>
    /// <exception cref="RuntimeFrameException">any kind of error occurs while reading the icon data/creating an image identified by DTM type info</exception>
    /// <param name="dtmTypeInfo"></param>
    public Icon GetDtmIcon(ITypeInfoProvider dtmTypeInfo)
    {
      var iconFileName = string.Empty;
      // Only FDT 1.2 type info carries an icon file name. Other versions, or a null type info,
      // return null.
      if (dtmTypeInfo is ITypeInfoProviderFdt1 ti1)
      {
        iconFileName = ti1.Icon;
      }

      if (string.IsNullOrEmpty(iconFileName))
        return null;

      // Try to find the icon in case it has already been used and registered.
      var icon = loadedProject.ProjectData.GetDeviceIconByName(iconFileName);

      if (icon != null)
        return icon;

      // If the icon was not found create a new one.
      icon = Utility.CreateIcon(iconFileName);

      // A file that cannot be made into an icon is not cached, so the next call tries to load it
      // again.
      if (icon == null)
      {
        return null;
      }

      loadedProject.ProjectData.AddDeviceIcon(iconFileName, icon);

      return icon;
    }

    #endregion

    #endregion

    #region [Section 4] internal member

    /// <summary>
    /// This method registers for the DTM container events of the given proxy.
    ///
    /// In FDT 1.2 the connection point mechanism will be developed based on this mechanism.
    /// </summary>
    /// <remarks>Careful: If any event is added/removed here you also need to add/remove in
    /// method UnregisterFromDtmContainerEvents</remarks>
    /// <param name="dtmProxy">The proxy providing the actual events.</param>
    public void RegisterForDtmContainerEvents(IDtmProxyEvents dtmProxy)
    {
      // Every handler added here must be removed in UnregisterFromDtmContainerEvents. A missing
      // removal keeps this list attached to the proxy, and a handler added twice fires twice.
      dtmProxy.DTMStateChanged += DtmStateChanged;
      dtmProxy.DTMChanged += DtmChanged;
      dtmProxy.DTMFunctionChanged += DtmFunctionChanged;
      dtmProxy.DTMParameterChanged += DtmParameterChanged;
      dtmProxy.DTMLockChanged += DtmLockChanged;
      dtmProxy.DTMDownloadFinished += DtmDownloadFinished;
      dtmProxy.DTMUploadFinished += DtmUploadFinished;
      dtmProxy.DTMProgress += DtmProgress;
      dtmProxy.DTMError += DtmError;
      dtmProxy.DTMPrint += DtmPrint;
      dtmProxy.DTMNavigation += DtmNavigation;
      dtmProxy.DTMAuditTrailStart += DtmAuditTrailStart;
      dtmProxy.DTMAuditTrail += DtmAuditTrail;
      dtmProxy.DTMAuditTrailEnd += DtmAuditTrailEnd;
      dtmProxy.DTMChannelFunctionChanged += DtmChannelFunctionChanged;

      dtmProxy.DTMInstanceDataListChanged += DtmInstanceDataListChanged;

      dtmProxy.DTMDeviceDataListChanged += DtmDeviceDataListChanged;
      dtmProxy.DTMDeviceTypeInfoChanged += DtmDeviceTypeInfoChanged;

      dtmProxy.DTMFunctionFinished += DtmFunctionFinished;

      dtmProxy.DTMUiFunctionStarted += DtmUiFunctionStarted;
      dtmProxy.DTMUiFunctionOpened += DtmUiFunctionOpened;
      dtmProxy.DTMUiFunctionClosed += DtmUiFunctionClosed;
      dtmProxy.DtmUiFunctionInitialized += DtmUiFunctionInitialized;

      dtmProxy.DTMProgressOperationStarted += DtmProgressOperationStarted;
      dtmProxy.DTMProgressOperationStopped += DtmProgressOperationStopped;
      dtmProxy.DTMProgressablePeriodEnter += DtmProgressablePeriodEnter;
      dtmProxy.DTMProgressablePeriodLeave += DtmProgressablePeriodLeave;
    }

    /// <summary>
    /// This method unregisters for the DTM container events of the given proxy.
    ///
    /// In FDT 1.2 the connection point mechanism will be developed based on this mechanism.
    /// The connection point would simply unregister for all events.
    /// </summary>
    /// <remarks>Careful: If any event is added/removed here you also need to add/remove in
    /// method RegisterForDtmContainerEvents</remarks>
    /// <param name="dtmProxy">The proxy providing the actual events.</param>
    public void UnregisterFromDtmContainerEvents(IDtmProxyEvents dtmProxy)
    {
      // This list of removals has to match RegisterForDtmContainerEvents one for one. The order
      // does not matter.
      dtmProxy.DTMStateChanged -= DtmStateChanged;
      dtmProxy.DTMChanged -= DtmChanged;
      dtmProxy.DTMFunctionChanged -= DtmFunctionChanged;
      dtmProxy.DTMParameterChanged -= DtmParameterChanged;
      dtmProxy.DTMLockChanged -= DtmLockChanged;
      dtmProxy.DTMDownloadFinished -= DtmDownloadFinished;
      dtmProxy.DTMUploadFinished -= DtmUploadFinished;
      dtmProxy.DTMProgress -= DtmProgress;
      dtmProxy.DTMError -= DtmError;
      dtmProxy.DTMPrint -= DtmPrint;
      dtmProxy.DTMNavigation -= DtmNavigation;
      dtmProxy.DTMAuditTrailStart -= DtmAuditTrailStart;
      dtmProxy.DTMAuditTrail -= DtmAuditTrail;

      dtmProxy.DTMAuditTrailEnd -= DtmAuditTrailEnd;
      dtmProxy.DTMChannelFunctionChanged -= DtmChannelFunctionChanged;
      dtmProxy.DTMInstanceDataListChanged -= DtmInstanceDataListChanged;

      dtmProxy.DTMDeviceDataListChanged -= DtmDeviceDataListChanged;
      dtmProxy.DTMDeviceTypeInfoChanged -= DtmDeviceTypeInfoChanged;
      dtmProxy.DTMFunctionFinished -= DtmFunctionFinished;
      dtmProxy.DTMUiFunctionStarted -= DtmUiFunctionStarted;

      dtmProxy.DTMUiFunctionOpened -= DtmUiFunctionOpened;
      dtmProxy.DTMUiFunctionClosed -= DtmUiFunctionClosed;
      dtmProxy.DtmUiFunctionInitialized -= DtmUiFunctionInitialized;
      dtmProxy.DTMProgressOperationStarted -= DtmProgressOperationStarted;

      dtmProxy.DTMProgressOperationStopped -= DtmProgressOperationStopped;
      dtmProxy.DTMProgressablePeriodEnter -= DtmProgressablePeriodEnter;
      dtmProxy.DTMProgressablePeriodLeave -= DtmProgressablePeriodLeave;
    }

    // <summary>
    // This method loads the DTMItemBase.
    // </summary>
    // <param name="ioData">A delegate to the data storage object.</param>
    public IDTMListItem LoadDtmListItem(IDtmData ioData)
    {
      // The storage is refreshed before the list item is built, so the item is created from the
      // current state of the storage.
      ioData.Refresh();
      IDtmRuntimeListItem dtmListItem = null;
      var dtmId = string.Empty;
      // Load new instance and add it to the list
      try
      {
        // A null type info lets the factory take the device type from the stored data and not from
        // a caller.
        dtmListItem = IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>().CreateDtmListItem(ioData, null);
        dtmId = dtmListItem.DTMID;

        lock (syncRoot)
          dtmItems.Add(ioData.SystemTag, dtmListItem);

        // The instance object is needed by the GUI to deliver the parent DTM in the topology,
        // thus we should not make it dependant on the user making a simple project load.
        dtmListItem.LoadEngineeringData();
        return dtmListItem;
      }
      catch (Exception)
      {
        // Cleanup, but ignore exceptions that might occur while doing so.
        if (dtmListItem != null)
        {
          // Any error during cleanup is swallowed so that the original exception is rethrown
          // unchanged by the bare throw below.
          try
          {
            dtmListItem.RemoveAndDisposeDtm(true);
            lock (syncRoot)
              dtmItems.Remove(ioData.SystemTag);

            // If CreateDtmListItem itself threw, dtmListItem is null and this block is skipped, so
            // the stored data is kept. It is deleted only when the item was created and then
            // failed.
            loadedProject.ProjectData.RemoveDtmData(dtmId);
          }
          // ReSharper disable once EmptyGeneralCatchClause
          catch
          {
          }
        }

        throw;
      }
    }
    // <summary>
    // This method disposes the DTMItemBase.
    // </summary>
    public void DisposeAll()
    {
    }

    #region Export

    /// <summary>
    /// This method is used to export a DTM instance.
    /// </summary>
    /// <param name="dtmId">A valid DTM ID.</param>
    /// <param name="fullExport">Included child device details in the export node structure (not supported every device type uses the export flags).</param>
    /// <param name="exportBehavior">Flags validating the different export details for detailed export retrieval.</param>
    /// <returns>A <see cref="DtmNode"/> structure containing the data retrieved from the DTM.</returns>
    internal DtmNode ExportDtm(string dtmId, bool fullExport, ExportBehavior exportBehavior)
    {
      IDtmRuntimeListItem itm;
      lock (syncRoot)
      {
        var sysTag = GuidConverter.StringToGuid(dtmId);
        // A missing id throws KeyNotFoundException here. The export itself runs outside the lock,
        // because it may raise callbacks into this list.
        itm = dtmItems[sysTag];
      }

      return itm.ExportDtm(fullExport, exportBehavior);
    }

    /// <summary>
    /// Throws an <see cref="InvalidDTMStateException"/> if the frame is not offline or has not port-circles assigned.
    /// User is supposed to offline the frame before!
    /// </summary>
    /// <param name="dtmId">The identifier of the frame to test.</param>
    /// <exception cref="InvalidDTMStateException">If dtmId is not offline.</exception>
    internal void VerifyDtmIsOffline(string dtmId)
    {
      IDTMListItem itm;
      lock (syncRoot)
      {
        var sysTag = GuidConverter.StringToGuid(dtmId);
        itm = dtmItems[sysTag];
      }

      var state = itm.DTMState;
      // Only the Offline state is accepted. Any other state means the DTM is online, busy or in
      // transition.
      if (state != DTMStateEnum.Offline)
      {
        throw new InvalidDTMStateException(this, dtmId, state,
          TopologyImportExportManagerResources.ImportExportXML003);
      }
    }

    /// <summary>
    /// This method is used to import a new DTM instance.
    /// </summary>
    /// <param name="importArguments">All arguments influencing the import.</param>
    /// <returns>The created <see cref="IDtmRuntimeListItem"/>.</returns>
    /// <exception cref="DTMNotInstalledException">If the device is not installed (any more).</exception>
    /// <exception cref="DTMStartException">If the device is installed and a device type provider could be obtained but the <see cref="IDTMListItem"/> could not initialized.</exception>
    /// <exception cref="DTMException">If an DTM error occurs.</exception>
    /// <exception cref="InternalCancelException">If this exception is thrown by an internal method (e.g. <see cref="IDtmRuntimeListItem.SaveEngineeringData"/>, the actual <see cref="RuntimeFrameException"/> could be determined and is needed for higher level method to propagate the error.</exception>
    /// <exception cref="RuntimeFrameException">If the device is installed, the creation of the list item was successful and an exception was thrown during import.<br /> Follow the chained <see cref="Exception.InnerException" /> for more details.</exception>
    internal IDTMListItem ImportDtm(ImportDtmNodeArguments importArguments)
    {
      // The id is read before the import starts so that the log and the wrapped exception can name
      // the DTM even when the import fails.
      var dtmId = importArguments.DtmId;
      try
      {
        return ImportDtmInternal(importArguments);
      }
      catch (DTMNotInstalledException dnie)
      {
        LogEvent(LogEventTypeEnum.Error,
          string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.RuntimeFrameExceptionTheDtmCanNotBeImported,
            dtmId)
          , new object[1] { dnie });
        throw new DTMNotInstalledException(this, dtmId,
          string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.RuntimeFrameExceptionTheDtmCanNotBeImported,
            dtmId), dnie);
      }
      catch (DTMStartException dse)
      {
        LogEvent(LogEventTypeEnum.Error,
          string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.RuntimeFrameExceptionTheDtmCanNotBeImported,
            dtmId)
          , new object[1] { dse });
        throw new DTMStartException(this, dtmId,
          string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.RuntimeFrameExceptionTheDtmCanNotBeImported,
            dtmId), dse);
      }
      catch (InternalCancelException)
      {
        // A cancel is logged only as a warning and rethrown unchanged, so callers can tell it
        // apart from a real failure.
        LogEvent(LogEventTypeEnum.Warning, RuntimeFrameResources.InternalCancelException);
        throw;
      }
      catch (RuntimeFrameException rfe)
      {
        LogEvent(LogEventTypeEnum.Error,
          string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.RuntimeFrameExceptionTheDtmCanNotBeImported,
            dtmId)
          , new object[1] { rfe });
        throw new DTMException(this, dtmId,
          string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.RuntimeFrameExceptionTheDtmCanNotBeImported,
            dtmId), rfe);
      }
    }

    /// <summary>
    /// Adds a temporary DTM of the given type, runs the given function with its opened proxy and removes the DTM afterwards.
    /// </summary>
    /// <param name="dtmTypeInfo">Identification info about the DTM to create.</param>
    /// <param name="action">The function to run with the opened DTM proxy.</param>
    /// <returns>The result of <paramref name="action"/>.</returns>
    internal T RunWithStandaloneDtmProxy<T>(ITypeInfoProvider dtmTypeInfo, Func<IDTMProxy, T> action)
    {
      // The temporary DTM has a freshly generated id, so it cannot clash with an existing
      // instance. It is always removed in the finally block, even if the action throws.
      var dtmListItem = AddDtm(dtmTypeInfo);
      try
      {
        using (IDTMProxy dtmProxy = dtmListItem.OpenDTM())
        {
          // FDT2 and FDT3 items start asynchronously, so the action is called only once the item
          // has reached running state. FDT 1.2 items are used as soon as they are opened.
          if (dtmListItem is IFdt2DTMListItem fdt2Item)
          {
            fdt2Item.WaitForRunningState();
          }
          else if (dtmListItem is IFdt3DtmListItem fdt3Item)
          {
            fdt3Item.WaitForRunningState();
          }

          // The proxy is disposed before RemoveDTM runs, because the using block closes ahead of
          // the finally block.
          return action(dtmProxy);
        }
      }
      finally
      {
        // Any exception thrown here replaces the one from the action, because RemoveDTM wraps its
        // errors as DTMList007.
        RemoveDTM(dtmListItem.DTMID, true);
      }
    }

    /// <summary>
    /// This method is used to import a new DTM instance.
    /// </summary>
    /// <param name="importArguments">All arguments influencing the import.</param>
    /// <returns>The created <see cref="IDtmRuntimeListItem"/>.</returns>
    /// <exception cref="DTMNotInstalledException">If the device is not installed (any more).</exception>
    /// <exception cref="DTMStartException">If the device is installed and a device type provider could be obtained but the <see cref="IDTMListItem"/> could not initialized.</exception>
    /// <exception cref="DTMException">If an DTM error occurs.</exception>
    /// <exception cref="InternalCancelException">If this exception is thrown by an internal method (e.g. <see cref="IDtmRuntimeListItem.SaveEngineeringData"/>, the actual <see cref="RuntimeFrameException"/> could be determined and is needed for higher level method to propagate the error.</exception>
    /// <exception cref="RuntimeFrameException">If the device is installed, the creation of the list item was successful and an exception was thrown during import.<br /> Follow the chained <see cref="Exception.InnerException" /> for more details.</exception>
    private IDtmRuntimeListItem ImportDtmInternal(ImportDtmNodeArguments importArguments)
    {
      // Some convenient variables
      var dtmNode = importArguments.DtmNode;
      var dtmId = importArguments.DtmId;
      var parentTopologyNode = importArguments.ParentTopologyNode;
      var childChannelDtmMap = new Dictionary<TopologyNode, TopologyNode>();

      var importedNodes = new ImportedDtmNodeStack();

      // Memory optimization is switched off for the whole import, children included, because it
      // could dispose DTMs whose data is still needed; the finally block switches it back on once
      // per call, so nested child imports switch it off and on in pairs.
      try
      {
        // prevent memory optimization when the device is offline, since the optimization will dispose the DTMs,
        // when information is needed to create child frames (e.g. in postprocessing of FRAME_imports)
        dtmLifeTimeController.InternalDisableMemoryOptimization();

        // Create the storage object for the DTM in database and temp folder
        var ioData = loadedProject.ProjectData.AddDtmData(dtmId);

        // Create DTM and initialize the FDT device object with the stored host database.
        var dtmListItem =
          IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>().CreateDtmListItem(dtmNode, ioData,
            importArguments.OverallArguments.Behavior);

        // The item goes into the list before the topology node is created and before ImportDtm
        // runs, so callbacks raised during the import can already look up this DTM by its system
        // tag.
        lock (syncRoot)
          dtmItems.Add(ioData.SystemTag, dtmListItem);

        var topology = (DtmTopology) loadedProject.Topology;

        var preliminaryNode = topology.AddPreliminaryDtmNode(dtmId);

        // HostParent is null for the root item or when importing a “new” device
        if (parentTopologyNode != null)
        {
          // Add the parent-child relation manually since this is new frame (not calling IDTMList.AddDTM)
          parentTopologyNode.AddChild(preliminaryNode, importArguments.PredecessorNodeId);
          preliminaryNode.AddParent(parentTopologyNode, importArguments.ParentChannelId,
            importArguments.ParentChannelLabel);
        }

        if (dtmNode.ChannelNodes != null)
        {
          // In the FRAMEimport case we need to insert the children of the FRAMEimport in a specific order
          foreach (CommunicationChannelNode channelNode in dtmNode.ChannelNodes)
          {
            // Get child nodes of the FRAMEimport
            if (channelNode.ChildDtmNodes != null)
            {
              // predecessorId chains the siblings of one channel in import order. The first child
              // gets null and each later child gets the DTMID of the one before it, so the order
              // of the children in the import data is kept.
              string predecessorId = null;

              foreach (var childNode in channelNode.ChildDtmNodes)
              {
                if (childNode != null)
                {
                  // ReSharper disable once PossibleInvalidOperationException
                  var preserveIdentity = importArguments.OverallArguments.Behavior.KeepDtmSystemTags;
                  // With KeepDtmSystemTags the child keeps its system tag from the import data.
                  // Without it the child gets a fresh GUID, so the same node can be imported more
                  // than once without the Contains check reporting a duplicate.
                  var childDtmSystemTag = preserveIdentity
                    ? childNode.DtmSystemTag
                    : Guid.NewGuid();
                  var childDtmId = GuidConverter.GuidToString(childDtmSystemTag);

                  var channelReference =
                    new ChannelReference(GuidConverter.StringToGuid(dtmId), channelNode.Id);
                  var childTypeInfo =
                    IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>().GetActiveType(childNode);
                  var dtmSystemGuiLabel = childNode.DtmSystemGuiLabel;

                  // Two nodes are built for each child: one with the tag from the import data and
                  // one with the tag actually used. The map passed to dtmListItem.ImportDtm lets
                  // the parent translate its channel references from one to the other. With
                  // KeepDtmSystemTags both nodes carry the same tag.
                  var importChildChannelMap =
                    new TopologyNode(childNode.DtmSystemTag, dtmSystemGuiLabel, childTypeInfo, channelReference);
                  var ourChildChannelMap =
                    new TopologyNode(childDtmSystemTag, dtmSystemGuiLabel, childTypeInfo, channelReference);

                  var childArgs = new ImportDtmNodeArguments(importArguments.OverallArguments,
                    childNode, dtmId, childDtmId, preliminaryNode, channelNode.Id, channelNode.Label,
                    predecessorId, importedNodes);

                  try
                  {
                    var item = ImportDtmInternal(childArgs);

                    // Store for subsequent children to form a linked list
                    predecessorId = item.DTMID;

                    // A child that failed never reaches this line, so it is left out of the map.
                    // The parent then imports without any reference to it.
                    childChannelDtmMap.Add(importChildChannelMap, ourChildChannelMap);
                  }
                  catch (InternalCancelException rfx)
                  {
                    topology.FinalRemoveDtm(childArgs.DtmId); // Do not save changes to parent
                    throw new InternalCancelException(this, rfx);
                  }
                  catch (Exception ex)
                  {
                    // Any other failure is wrapped in a RuntimeFrameException so it can be
                    // reported. Type info is fetched on a best-effort basis, and if that fails ti
                    // stays null.
                    var rfx = ex as RuntimeFrameException ??
                              new RuntimeFrameException(this, RuntimeFrameResources.RuntimeFrameExceptionICompleteImport,
                                ex);
                    ITypeInfoProvider ti = null;
                    try
                    {
                      // Try to retrieve type information...
                      ti = IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>().CreateTypeInfoProvider(childArgs.DtmNode, false);
                    }
                    // ReSharper disable once EmptyGeneralCatchClause
                    catch
                    {
                    }

                    // The overall arguments decide whether a failed child is skipped. If it is
                    // skipped, the import goes on with the next sibling and predecessorId is left
                    // unchanged.
                    var ignoreError = importArguments.OverallArguments.InformNodeImportFailure(childArgs.DtmNode,
                      childArgs.DtmId, ti, rfx);
                    topology.FinalRemoveDtm(childArgs.DtmId); // Do not save changes to parent

                    if (!ignoreError)
                    {
                      // A failure that is not ignored becomes an InternalCancelException. This
                      // makes every enclosing level roll back and throw again, so the import is
                      // cancelled as a whole.
                      throw new InternalCancelException(this);
                    }
                  }
                }
              }
            }
          }
        }

        // Import the DTM data
        // If this imports child DTMs, then also insert them below childChannelDTMs and make those
        // known through the corresponding channel of this DTM:
        dtmListItem.ImportDtm(importArguments.OverallArguments, dtmNode, childChannelDtmMap);

        // This DTM is pushed onto the caller's stack first and its own children's stack after it.
        // The caller's rollback pops in reverse order, so the children are removed before their
        // parent.
        importArguments.ImportedNodes.Push(
          new ImportedDtmNodeInfo(dtmNode, dtmListItem, preliminaryNode, importArguments.ParentNodeId));
        importArguments.ImportedNodes.Push(importedNodes);
        return dtmListItem;
      }
      catch (RuntimeFrameException rfx)
      {
        var topology = (DtmTopology) loadedProject.Topology;
        // Rollback other child frame imports that may have been successfully imported yet:
        RollbackImportedNodes(importedNodes);
        topology.RemovePreliminaryDtmNode(dtmId);
        RemoveDtmNotDeletingResources(dtmId);
        LogEvent(LogEventTypeEnum.Error, rfx.Message, rfx);

        // Also fail on this level...
        throw;
      }
      finally
      {
        dtmLifeTimeController.InternalEnableMemoryOptimization();
      }
    }

    internal void RollbackImportedNodes(ImportedDtmNodeStack importedNodes)
    {
      // Nodes are popped last-in first-out, so the most recently imported DTM is removed first.
      while (importedNodes.Any())
      {
        var importedNode = importedNodes.Pop();
        RollbackImportedNode(importedNode);
      }
    }

    /// <summary>
    /// This method roll backs an import of a device (DTM).
    /// </summary>
    /// <param name="importedNode">The actually rolled back device.</param>
    private void RollbackImportedNode(ImportedDtmNodeInfo importedNode)
    {
      var topology = (DtmTopology) loadedProject.Topology;
      var dtmId = importedNode.DtmId;
      // The topology entry is removed first; RemoveDTM then calls FinalRemoveDtm for the same id a
      // second time. RemoveDTM throws InvalidDataAccessModeException unless the project is in
      // ReadWrite mode.
      topology.FinalRemoveDtm(dtmId);
      RemoveDTM(dtmId, true);
    }

    /// <summary>
    /// Removes the corresponding project-tmp folder.
    /// </summary>
    /// <param name="dtmId"></param>
    private void RemoveDtmNotDeletingResources(string dtmId)
    {
      // The data is removed without shutting the DTM down, which is why this path is used for a
      // DTM whose import failed. Removing the entry only if the key is present makes a second call
      // do nothing.
      lock (syncRoot)
      {
        loadedProject.ProjectData.RemoveDtmData(dtmId);

        var dtmSystemTag = GuidConverter.StringToGuid(dtmId);
        if (dtmItems.ContainsKey(dtmSystemTag))
          dtmItems.Remove(dtmSystemTag);
      }
    }

    #endregion

    #region Device instantiation during import

    /// <summary>
    /// Replaces the device type of an existing FDT3 list item.
    /// </summary>
    /// <param name="dtmListItem"></param>
    /// <param name="typeInfo"></param>
    private void ReplaceDtmWithFdt3(IDtmRuntimeListItemFdt3 dtmListItem, ITypeInfoProviderFdt3 typeInfo)
    {
      dtmListItem.ReplaceByNewDeviceType(typeInfo);
    }

    /// <summary>
    /// Replaces the device type of an existing FDT2 list item.
    /// </summary>
    /// <param name="dtmListItem">The existing <see cref="IDtmRuntimeListItem"/> whose device type is replaced.</param>
    /// <param name="typeInfo">The Fdt200 type information provider of the new device type.</param>
    private void ReplaceDtmWithFdt200(IDtmRuntimeListItemFdt2 dtmListItem, ITypeInfoProviderFdt2 typeInfo)
    {
      dtmListItem.ReplaceByNewDeviceType(typeInfo);
    }
    /// <summary>
    /// Uses existing <see cref="DtmData"/> to create a new <see cref="IDtmRuntimeListItem"/> of a higher FDT version.
    /// </summary>
    /// <remarks>It is assumed, that no instance references, e.g. in <see cref="FrameApplication.ProjectData"/> remain.</remarks>
    /// <param name="dtmListItem">The existing <see cref="IDtmRuntimeListItem"/> to replace.</param>
    /// <param name="typeInfo">The Fdt200 type information provider used to create the new loader.</param>
    private void ReplaceDtmWithFdt200(IDtmRuntimeListItemFdt1 dtmListItem, ITypeInfoProviderFdt2 typeInfo)
    {
      // An FDT 1.2 item cannot change itself into FDT2. A new item is built on the same DtmData
      // and takes over the same system tag. The old item is not disposed here.
      var newDtmListItem = IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>().CreateDtmListItem(dtmListItem.DtmData, typeInfo);
      lock (syncRoot)
      {
        // Assigning by key replaces the entry in place. If the tag is missing, the new item is
        // added rather than an exception thrown.
        dtmItems[dtmListItem.SystemTag] = newDtmListItem;
      }
    }
    /// <summary>
    /// Replaces the device type of an existing FDT1.2 list item.
    /// </summary>
    /// <param name="dtmListItem">The existing <see cref="IDtmRuntimeListItem"/> whose device type is replaced.</param>
    /// <param name="typeInfo">The FDT1.2 type information provider of the new device type.</param>
    private void ReplaceDtmWithFdt100(IDtmRuntimeListItemFdt1 dtmListItem, ITypeInfoProviderFdt1 typeInfo)
    {
      dtmListItem.ReplaceByNewDeviceType(typeInfo);
    }

    #endregion

    /// <summary>
    /// This method checks whether a DTM with a given id is already contained in the
    /// list. This is a non public version of Contains that can be called by the
    /// UpdateManager since there we do not want to cause an exception.
    /// </summary>
    /// <exception cref="ArgumentNullException">if the DTM identifier is null.</exception>
    /// <exception cref="ArgumentException">if the DTM identifier is not a valid GUID string.</exception>
    /// <param name="dtmId"></param>
    internal bool ContainsKey(string dtmId)
    {
      lock (syncRoot)
      {
        // No null check here: a null id goes straight to StringToGuid, unlike Contains.
        var dtmSystemTag = GuidConverter.StringToGuid(dtmId); // Raises an exception if we have an invalid GUID string
        return dtmItems.ContainsKey(dtmSystemTag);
      }
    }

    /// <summary>
    /// This method logs a DTM specific event.
    /// </summary>
    /// <param name="dtmId">DTM identifier of the DTM sending the event.</param>
    /// <param name="type">Type of the event.</param>
    /// <param name="message">Message text.</param>
    /// <param name="data">Custom log module data.</param>
    internal void LogDtmEvent(string dtmId, LogEventTypeEnum type, string message, params object[] data)
    {
      string guiLabel = null;

      lock (syncRoot)
      {
        var dtmSystemTag = GuidConverter.StringToGuid(dtmId);
        // An id that is not in the list is still logged, just with a null GUI label.
        if (dtmItems.TryGetValue(dtmSystemTag, out var dtmListItem))
        {
          guiLabel = dtmListItem.TAG;
        }
      }

      var evt = new LogEvent
      {
        Type = type,
        Source = InternalModuleInfo.ModuleName,
        DtmId = dtmId,
        DtmSystemGuiLabel = guiLabel,
        Message = message,
        Data = data
      };

      LogEvent(evt);
    }

    /// <summary>
    /// Replaces the device type of the DTM with the given identifier by <paramref name="newTypeInfo"/>.
    /// <list type="table">
    /// <item>fdt3 to fdt3, fdt2 to fdt2 and fdt1.2 to fdt1.2: The list item replaces its device type itself.</item>
    /// <item>fdt1.2 to fdt2: A new list item is created from the existing data and replaces the old one in the list.</item>
    /// <item>lower versions to fdt3: Not supported.</item>
    /// </list>
    /// </summary>
    /// <param name="dtmId"></param>
    /// <param name="newTypeInfo">Description of the new device type to select.</param>
    internal void ReplaceDtm(string dtmId, ITypeInfoProvider newTypeInfo)
    {
      var listItem = this[dtmId];
      var currentTi = listItem.DTMTypeInfo;

      var currentFdtVersionMajor = currentTi.SupportedFDTVersion.Major;
      var newFdtVersionMajor = newTypeInfo.SupportedFDTVersion.Major;

      // The switch is on the major version of the new type. Major versions other than 2 and 3 go
      // to the FDT 1.2 branch, and an invalid cast throws if the item or type info does not match.
      if (newFdtVersionMajor == 3)
      {
        var newTypeInfoFdt3 = (ITypeInfoProviderFdt3) newTypeInfo;
        if (currentFdtVersionMajor == 3)
        {
          ReplaceDtmWithFdt3((IDtmRuntimeListItemFdt3) listItem, newTypeInfoFdt3);
        }
        else
        {
          // Converting from any lower version to FDT3 is always refused. The message text does not
          // change what is checked here.
          throw new NotSupportedException("Conversion from FDT12.0 to FDT20.0 is not possible.");
        }
      }
      else if (newFdtVersionMajor == 2)
      {
        var newTypeInfoFdt2 = (ITypeInfoProviderFdt2) newTypeInfo;
        // An item below version 2 is taken to be an FDT 1.2 item and rebuilt. An item of version 2
        // or higher is cast to the FDT2 item interface.
        if (currentFdtVersionMajor < 2)
        {
          ReplaceDtmWithFdt200((IDtmRuntimeListItemFdt1) listItem, newTypeInfoFdt2);
        }
        else
        {
          ReplaceDtmWithFdt200((IDtmRuntimeListItemFdt2) listItem, newTypeInfoFdt2);
        }
      }
      else
      {
        ReplaceDtmWithFdt100((IDtmRuntimeListItemFdt1)listItem, (ITypeInfoProviderFdt1)newTypeInfo);
      }
    }

    /// <summary>
    /// Gets the <see cref="ICatalogProxy"/> for work with the device catalog.
    /// </summary>
    /// <returns>The one and only <see cref="ICatalogProxy"/> instance.</returns>
    public ICatalogProxy GetCatalogProxy()
    {
      return loadedProject.GetCatalogProxy();
    }

    #endregion

    #region [Section 5] private member

    #region Item event routing

    private void DtmStateChanged(object sender, string dtmId, DTMStateEnum state, CommunicationError communicationError)
    {
      dtmListEvents.OnDtmStateChanged(this, dtmId, state, communicationError);
    }

    private void DtmChanged(object sender, string dtmId)
    {
      // Events can arrive for DTM instances that have no entry in this list. They are dropped
      // quietly here so the Guid indexer does not throw.
      if (!Contains(dtmId))
      {
        // "Ghost" item in DtmManager (common DTM instance) with no corresponding DtmRuntimeListItem
        return;
      }
      // Notify the list item about the data change, but not vice versa
      var sysTag = GuidConverter.StringToGuid(dtmId);
      var itm = this[sysTag];

      // Refresh the tag and bus address of FDT1.2 devices
      if (itm is IDtmRuntimeListItemFdt1 fdt12Itm)
      {
        fdt12Itm.RequestTagFromDtm();
        fdt12Itm.RequestBusAddressFromDtm();
      }

      // Write the updated configuration from the device unless the project is read-only.
      if (loadedProject.DataAccessMode != DataAccessModeEnum.ReadOnly)
      {
        itm.SaveEngineeringData();
      }

      // Notify our own event listeners
      dtmListEvents.OnDtmChanged(this, dtmId);
    }

    private void DtmFunctionChanged(object sender, string dtmId)
    {
      dtmListEvents.OnDtmFunctionChanged(this, dtmId);
    }

    private void DtmChannelFunctionChanged(object sender, string dtmId, string channelId)
    {
      dtmListEvents.OnDtmChannelFunctionChanged(this, dtmId, channelId);
    }

    private void DtmProgress(object sender, string dtmId, int progress, string message, bool hideProgress)
    {
      dtmListEvents.OnDtmProgress(this, dtmId, progress, message, hideProgress);
    }

    private void DtmLockChanged(object sender, string dtmId, bool locked, UserInformation userInformation)
    {
      dtmListEvents.OnDtmLockChanged(this, dtmId, locked, userInformation);
    }

    private void DtmProgressOperationStopped(object sender, string dtmId)
    {
      // The original sender is passed on here and in the start handler, while the other handlers
      // pass this list as sender.
      dtmListEvents.OnDTMProgressOperationStopped(sender, dtmId);
    }

    private void DtmProgressOperationStarted(object sender, string dtmId)
    {
      dtmListEvents.OnDTMProgressOperationStarted(sender, dtmId);
    }

    private void DtmProgressablePeriodEnter(object sender, string dtmId)
    {
      dtmListEvents.OnDTMProgressablePeriodEnter(this, dtmId);
    }

    private void DtmProgressablePeriodLeave(object sender, string dtmId)
    {
      dtmListEvents.OnDTMProgressablePeriodLeave(this, dtmId);
    }

    private void DtmParameterChanged(object sender, string dtmId)
    {
      // Like DtmChanged, events for DTM instances with no entry in this list are dropped quietly.
      if (!Contains(dtmId))
      {
        // "Ghost" item in DtmManager (common DTM instance) with no corresponding DtmRuntimeListItem
        return;
      }
      var itm = this[dtmId] as IDtmRuntimeListItemFdt1;
      // Refresh the tag and bus address of FDT1.2 devices
      if (itm != null)
      {
        itm.RequestTagFromDtm();
        itm.RequestBusAddressFromDtm();
      }

      dtmListEvents.OnDtmParameterChanged(this, dtmId);
    }

    private void DtmDownloadFinished(object sender, string dtmId, bool success)
    {
      dtmListEvents.OnDtmDownloadFinished(this, dtmId, success);
    }

    private void DtmUploadFinished(object sender, string dtmId, bool success)
    {
      dtmListEvents.OnDtmUploadFinished(this, dtmId, success);
    }

    private void DtmError(object sender, string dtmId, string errorText)
    {
      dtmListEvents.OnDtmError(this, dtmId, errorText);
    }

    private void DtmPrint(object sender, string dtmId, string data)
    {
      dtmListEvents.OnDtmPrint(this, dtmId, data);
    }

    private void DtmNavigation(object sender, string dtmId)
    {
      dtmListEvents.OnDtmNavigation(this, dtmId);
    }

    private void DtmAuditTrailStart(object sender, string dtmId)
    {
      dtmListEvents.OnDtmAuditTrailStart(this, dtmId);
    }

    private void DtmAuditTrail(object sender, string dtmId, string temptext)
    {
      dtmListEvents.OnDtmAuditTrail(this, dtmId, temptext);
    }

    private void DtmAuditTrailEnd(object sender, string dtmId)
    {
      dtmListEvents.OnDtmAuditTrailEnd(this, dtmId);
    }

    private void DtmInstanceDataListChanged(object sender, string dtmId)
    {
      dtmListEvents.OnDtmInstanceDataListChanged(this, dtmId);
    }

    private void DtmDeviceDataListChanged(object sender, string dtmId)
    {
      dtmListEvents.OnDtmDeviceDataListChanged(this, dtmId);
    }

    private void DtmDeviceTypeInfoChanged(object sender, string dtmId)
    {
      dtmListEvents.OnDtmDeviceTypeInfoChanged(this, dtmId);
    }

    private void DtmFunctionFinished(object sender, string dtmId,
      string functionId, bool result, FunctionResult functionResult)
    {
      dtmListEvents.OnDtmFunctionFinished(this, dtmId, functionId, result, functionResult);
    }

    private void DtmUiFunctionStarted(object sender, string dtmId, string functionId)
    {
      dtmListEvents.OnDtmUiFunctionStarted(this, dtmId, functionId);
    }

    private void DtmUiFunctionOpened(object sender, string dtmId, string functionId)
    {
      dtmListEvents.OnDtmUiFunctionOpened(this, dtmId, functionId);
    }

    private void DtmUiFunctionClosed(object sender, string dtmId, string functionId)
    {
      dtmListEvents.OnDtmUiFunctionClosed(this, dtmId, functionId);
    }

    private void DtmUiFunctionInitialized(object sender, DtmUiFunctionInitializedEventArgs args)
    {
      dtmListEvents.OnDtmUiFunctionInitialized(this, args);
    }
    #endregion

    #endregion
  }
}
