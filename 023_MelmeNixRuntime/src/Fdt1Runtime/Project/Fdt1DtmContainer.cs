namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
  using System;
  using System.Collections;
  using System.Collections.Generic;
  using System.ComponentModel;
  using System.Diagnostics;
  using System.Globalization;
  using System.Linq;
  using System.Runtime.InteropServices;
  using System.Xml;
  using System.Xml.XPath;

  using Fdt;
  using Fdt.Datatypes;
  using Fdt.Exceptions;
  using Fdt.Frame;
  using Fdt.Frame.AuditTrail;
  using Fdt.Frame.Callbacks;
  using Fdt.Frame.Storage;
  using Fdt.Interfaces;
  using Fdt.Ralronex.Fdt200.Communication;
  using Fdt.Transformers.Fdt1ToFdt2;

  using Interop.NativeUtilities;

  using Ralronex.Fdt100;

  using MelmeNix.Runtime.Callbacks;
  using MelmeNix.Runtime.ComponentImplementation.Project;
  using MelmeNix.Runtime.ComponentImplementation.Utilities;
  using MelmeNix.Runtime.ComponentInterfaces.Exceptions;
  using MelmeNix.Runtime.Data;
  using MelmeNix.Runtime.Exceptions;
  using MelmeNix.Runtime.Fdt1Runtime.Transformers;
  using MelmeNix.Runtime.FdtInterop;
  using MelmeNix.Runtime.Resources;
  using MelmeNix.Runtime.SessionManagement.Strategies;
  using MelmeNix.Runtime.Utilities;
  using MelmeNix.Runtime.Xml;

  /// <summary>
  /// Wraps all methods / communication for an OEM DTM.
  /// </summary>
  internal class Fdt1DtmContainer : DtmSingleDataAccess
  {
    readonly int _dtmOnlineOperationDelay;
    readonly bool _dtmDisposalAllowedWhenOnline;
    readonly Fdt1DtmContainerManager _containerManager;
    readonly DtmTopology _topology;
    readonly WithTimestamp<FdtList<CommChannelInfo>> _commChannelInfos = new WithTimestamp<FdtList<CommChannelInfo>>(null);
    bool _finalDispose;

    public Fdt1DtmContainer(BaseAspects baseAspects,
      Fdt1DtmContainerManager containerManager,
      DtmTopology topology,
      DTMThreadingModelEnum dtmThreadingModel,
      DataAccessModeEnum dataAccessMode)
      : base(baseAspects)
    {
      this.DtmContainerState = DtmContainerState.Running;
      DtmThreadingModel = dtmThreadingModel;
      DataAccessMode = dataAccessMode;
      _containerManager = containerManager;
      _topology = topology;

      _dtmOnlineOperationDelay = Settings.GetSetting("configuration/appSettings/timeouts/add[@key = \"DTMOnlineOperationDelay\"]", 0);
      _dtmDisposalAllowedWhenOnline = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"DTMAllowShutdownWhileOnline\"]", false);
    }

    /// <summary>
    /// Gets a boolean, that indicates if the DTM is running (is in DTMState running).
    /// </summary>
    public override bool IsRunning
    {
      get
      {
        // Only the uninitialized state counts as not running. Every other state, offline ones
        // included, counts as running.
        return this.ExternalDtmState != DTMStateMachineEnum.uninitialized;
      }
    }

    /// <summary>
    /// Gets the ProgID of the DTM.
    /// </summary>
    public virtual string DtmProgId
    {
      get
      {
        if (DtmData.DeviceTypeInfo is Fdt12xTypeInfoProvider)
        {
          return ((Fdt12xTypeInfoProvider)(DtmData.DeviceTypeInfo)).DtmProgId;
        }

        return string.Empty;
      }
    }

    /// <summary>
    /// Gets the Functions XML of the DTM.
    /// </summary>
    /// <value>
    /// The Functions XML of the DTM, otherwise <see cref="String.Empty"/>.
    /// </value>
    public string DtmFunctionsXml
    {
      get
      {
        string functionsXml = this.GetDtmFunctions(true);

        return functionsXml;
      }
    }

    /// <summary>
    /// Gets or sets the DTM parameters (declaration XML string format).
    /// </summary>
    /// <value>
    /// The DTM declaration (parameter xml) or <see cref="String.Empty"/> if the DTM is not in a suitable state.
    /// </value>
    public string DtmParameterXml
    {
      get
      {
        XmlNamespaceManager xmlNamespaceManager;
        XmlDocument declarationDoc = this.GetDtmParametersXml(out xmlNamespaceManager);
        string declarationString = declarationDoc.InnerXml;
        return declarationString;
      }

      set
      {
        this.SetDtmParametersXml(value);
      }
    }

    /// <summary>
    /// Gets the DTM information as XML file.
    /// </summary>
    /// <value>
    /// The DTM information XML or <see cref="String.Empty"/> if the DTM is not in a suitable state.
    /// </value>
    public string DtmInformationXml
    {
      get
      {
        XmlNamespaceManager namespaceManager;
        string dtmInfoXml = this.GetDtmInformation(out namespaceManager);

        return dtmInfoXml;
      }
    }

    /// <summary>
    /// Gets a value indicating whether the DTM supports online functions.
    /// </summary>
    public bool SupportsOnlineFunctions
    {
      get
      {
        return this.Fdt12XDtmObject is IDtmOnlineParameter;
      }
    }

    /// <summary>
    /// This hides the base member with new instead of overriding it, so code holding a base
    /// reference still calls the base member.
    /// </summary>
    public new int DtmProcessId
    {
      get { return base.DtmProcessId; }
    }

    /// <summary>
    /// Gets a value indicating whether the DTM is busy/is processing something.
    /// </summary>
    public bool IsBusy
    {
      get
      {
        return this.IsBusyCore;
      }
    }

    /// <summary>
    /// Gets the value of the preset delay time for online identification in milliseconds.
    /// </summary>
    public int DtmOnlineOperationDelay
    {
      get
      {
        return _dtmOnlineOperationDelay;
      }
    }

    public override bool HasActiveParent
    {
      get
      {
        ITopologyNode topologyNode = this.TopologyNode;
        if (topologyNode != null)
        {
          ITopologyNodeCollection parentNodes = topologyNode.ParentNodes;
          // The container counts as having an active parent if any parent node's DTM is active in
          // the manager. A node without parents gives false.
          return parentNodes.Any(parent => _containerManager.IsDtmActive(parent.NodeID));
        }

        return false;
      }
    }

    public override bool HasActiveChild
    {
      get
      {
        ITopologyNode topologyNode = this.TopologyNode;
        if (topologyNode != null)
        {
          ITopologyNodeCollection childNodes = topologyNode.ChildNodes;
          // This is true if at least one child node's DTM is active. A DTM that is not in the
          // topology gives false.
          return childNodes.Any(child => _containerManager.IsDtmActive(child.NodeID));
        }

        return false;
      }
    }

    public override FdtList<CommChannelInfo> CommChannelInfos
    {
      get
      {
        // The channel list is fetched again when none is cached, when the cached list is empty, or
        // when the parameter XML changed after the list was fetched. An empty result is therefore
        // never cached and is asked for again on every read.
        if(_commChannelInfos.Value == null || _commChannelInfos.Value.Count == 0 || _commChannelInfos.Timestamp < DtmParameterXmlTimestamp)
        {
          _commChannelInfos.Value = this.GetChannelInfos();
        }

        return _commChannelInfos.Value;
      }
    }

    #region container state routines

    /// <summary>
    /// If there are no open interfaces or anything else, which indicates
    /// that the DTM is in any way busy.
    /// </summary>
    protected override bool CanBeDisposed
    {
      get
      {
        // A container that is already disposing cannot be disposed a second time.
        if(this.DtmContainerState == DtmContainerState.DisposeCurrentlyActive)
        {
          return false;
        }
        // By default only offline states up to offlineWithOpenUserInterface allow disposal. The
        // DTMAllowShutdownWhileOnline setting raises the limit to onlineWithOpenUserInterface. The
        // check relies on the enum being ordered by state.
        DTMStateMachineEnum finalStateForDisposal = _dtmDisposalAllowedWhenOnline ? DTMStateMachineEnum.onlineWithOpenUserInterface : DTMStateMachineEnum.offlineWithOpenUserInterface;
        if (this.DtmState > finalStateForDisposal)
        {
          return false;
        }

        bool isBusy = this.IsBusyCore;
        return !isBusy;
      }
    }

    #endregion container state routines

    #region hierarchy routines

    /// <summary>
    /// gets the information for the topology node corresponding to this data container
    /// </summary>
    private ITopologyNode TopologyNode
    {
      get { return _topology.FindNodeInternal(DtmId); }
    }

    #endregion hierarchy routines

    #region public functions

    /// <summary>
    /// Starts a new instance of the DTM (that is, create new), configure, and set it in the expected state (set by DTM).
    /// </summary>
    /// <param name="dtmData">
    /// DTM data used for configuring the DTM.
    /// </param>
    /// <remarks>
    /// A newly created DTM is set to offline first and is afterwards stepwise
    /// set in the demanded expected state (or FinalDTMState, which is normally
    /// "online") using the SetDTMOnline, SetDTMModeOff, ... methods supported by DTMs.
    /// </remarks>
    /// <exception cref="EnvironmentBrokenException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    /// <exception cref="RuntimeFrameException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    public virtual void StartNewDtm(IDtmData dtmData)
    {
      DtmData = dtmData;
      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer003);

      try
      {
        this.DtmContainerState = DtmContainerState.Running;
        // Stored instance data is loaded only if it is present and not empty. Otherwise the DTM
        // starts as a new instance.
        bool loadInstanceData = (dtmData.PersistentData != null && dtmData.PersistentData.InstanceData != null && dtmData.PersistentData.InstanceData.Any());
        this.StartDtm(loadInstanceData);
      }
      catch (EnvironmentBrokenException)
      {
        throw;
      }
      catch (Exception ex)
      {
        string message = DTMContainerResources.DTMContainer004 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, message, ex);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer025);
    }

    /// <summary>
    /// Starts a new instance of the DTM and configures it, using the DTM's persistent data only according to the behavior
    /// setting and sets it to a given DTM state.
    /// </summary>
    /// <param name="dtmData">
    /// DTM data used for configuring the DTM.
    /// </param>
    /// <param name="dtmState">
    /// The final DTM state.
    /// </param>
    /// <param name="fdtVersion">Version of the FDT standard for which the environment must be adapted.</param>
    /// <exception cref="EnvironmentBrokenException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    /// <exception cref="RuntimeFrameException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    public virtual void StartNewDtm(IDtmData dtmData, DTMStateMachineEnum dtmState, FDTVersion fdtVersion)
    {
      DtmData = dtmData;
      FinalDtmState = dtmState;
      FdtVersionToCallEnvironmentFor = fdtVersion;

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer003);

      try
      {
        this.DtmContainerState = DtmContainerState.Running;

        // This overload always starts without persistent data, no matter what dtmData holds.
        this.StartDtm(false);
      }
      catch (Exception ex)
      {
        string message = DTMContainerResources.DTMContainer004 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, message, ex);
      }
      finally
      {
        FinalDtmState = DTMStateMachineEnum.online;
        FdtVersionToCallEnvironmentFor = null;
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer025);
    }

    /// <summary>
    /// Load DTM from the database into the Runtime Environment.
    /// </summary>
    /// <param name="dtmData">
    /// DTM data used for configuring the DTM.
    /// </param>
    /// <exception cref="EnvironmentBrokenException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    /// <exception cref="RuntimeFrameException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    public void LoadDtm(IDtmData dtmData)
    {
      DtmData = dtmData;
      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer005);

      this.DtmContainerState = DtmContainerState.Running;

      try
      {
        this.StartDtm(true);
      }
      catch (EnvironmentBrokenException)
      {
        throw;
      }
      catch (Exception ex)
      {
        string message = DTMContainerResources.DTMContainer011 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, message, ex);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer026);
    }

    /// <summary>
    /// Load DTM from the database into the Runtime Environment, that is configure it using persistent data and
    /// put it in a demanded DTM state.
    /// </summary>
    /// <param name="dtmData">
    /// DTM data used for configuring the DTM.
    /// </param>
    /// <param name="dtmState">
    /// The final DTM state.
    /// </param>
    /// <param name="fdtVersion">Version of the FDT standard for which the environment must be adapted.</param>
    /// <exception cref="EnvironmentBrokenException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    /// <exception cref="RuntimeFrameException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    public void LoadDtm(IDtmData dtmData, DTMStateMachineEnum dtmState, FDTVersion fdtVersion)
    {
      DtmData = dtmData;
      FinalDtmState = dtmState;
      FdtVersionToCallEnvironmentFor = fdtVersion;

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer005);

      try
      {
        this.DtmContainerState = DtmContainerState.Running;

        this.StartDtm(true);
      }
      catch (Exception ex)
      {
        string message = DTMContainerResources.DTMContainer011 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, message, ex);
      }
      finally
      {
        FinalDtmState = DTMStateMachineEnum.online;
        FdtVersionToCallEnvironmentFor = null;
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer026);
    }

    /// <summary>
    /// Saves the DTMs changed parameters into the database.
    /// </summary>
    public void SaveDtm()
    {
      // The check uses the manager's data access mode, not this container's own DataAccessMode.
      if(this.Fdt1DtmContainerManager.DataAccessMode == DataAccessModeEnum.none)
      {
        throw new InvalidDataAccessModeException(this, DTMContainerResources.DTMContainer018);
      }

      //Call SetPersistency
	  LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer006);
      InvokePersistSave();

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer027);
    }

    /// <summary>
    /// Imports a DTM from the database into a new DTM instance.
    /// </summary>
    /// <param name="dtmData">
    /// DTM data used for configuring the DTM.
    /// </param>
    /// <param name="dtmImportExportData">The import data.</param>
    /// <param name="behavior">Control the import behavior.</param>
    /// <returns><see langword="true"/>, if the DTM was successfully imported and started.</returns>
    /// <exception cref="EnvironmentBrokenException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    /// <exception cref="RuntimeFrameException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    public bool ImportDtm(
        IDtmData dtmData,
        DTMImportExportData dtmImportExportData,
        ImportBehavior behavior)
    {
      DtmData = dtmData;
      this.DtmContainerState = DtmContainerState.Running;
      bool success = false;

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer028);

      // With no persistent data, the import is done through persistency while the DTM starts. If
      // NotStartDtm is set, nothing is imported and false is returned.
      if (dtmImportExportData.DTMPersistentData == null)
      {
        //Perform Import through SetPersistency

        if (!behavior.NotStartDtm)
        {
          try
          {
            this.StartDtm(false);
            success = true;
          }
          catch (DTMNotInstalledException)
          {
            if (!behavior.SucceedEvenDtmNotInstalled)
            {
              throw;
            }
          }
          catch (Exception ex)
          {
            string message = DTMContainerResources.DTMContainer030 + "\n(" + ex.Message + ")";
            throw RuntimeFrameException.GetCausalException(this, message, ex);
          }
        }
        LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer029);
        return success;
      }

      //Perform Import through Parameter Access, either before or after starting the DTM
      DTMImportExportData.DTMExportFormatEnum exportFormat = dtmImportExportData.DTMExportFormat;
      // Parameter XML is given to the DTM before it starts and is then loaded as stored data.
      // Other formats need a running DTM first, so the order of the two steps is swapped.
      if (exportFormat == DTMImportExportData.DTMExportFormatEnum.ParameterXml)
      {
        try
        {
          this.InvokeImport(dtmImportExportData, behavior); //inspect Behavior to decide how to run import
          if (!behavior.NotStartDtm)
          {
            // This is started with stored data so the DTM takes up the parameters that the import
            // just wrote.
            this.StartDtm(true);
            success = true;
          }
        }
        catch (DTMNotInstalledException)
        {
          if (!behavior.SucceedEvenDtmNotInstalled)
          {
            throw;
          }
        }
        catch (Exception ex)
        {
          string message = DTMContainerResources.DTMContainer030 + "\n(" + ex.Message + ")";
          throw RuntimeFrameException.GetCausalException(this, message, ex);
        }
      }
      else
      {
        try
        {
          if (!behavior.NotStartDtm)
          {
            // If NotStartDtm is set, the import below runs on a DTM that has not been started, and
            // the result is false even when the import succeeds.
            this.StartDtm(false);
            success = true;
          }
          this.InvokeImport(dtmImportExportData, behavior);      //inspect Behavior to decide how to run import
        }
        catch (DTMNotInstalledException)
        {
          if (!behavior.SucceedEvenDtmNotInstalled)
          {
            throw;
          }
        }
        catch (Exception ex)
        {
          string message = DTMContainerResources.DTMContainer030 + "\n(" + ex.Message + ")";
          throw RuntimeFrameException.GetCausalException(this, message, ex);
        }
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer029);
      return success;
    }

    /// <summary>
    /// Exports the DTM from the Runtime Environment to a persistent format.
    /// </summary>
    /// <param name="exportType">Type of the export.</param>
    /// <param name="behavior">The export behavior.</param>
    /// <returns>The exported DTM data.</returns>
    /// <exception cref="EnvironmentBrokenException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    /// <exception cref="RuntimeFrameException">
    /// If DTMCreationFailed, PropertySetDTMFailed, RegisterOnCallbackFailed, SetDTMOfflineFailed,
    /// PropertySetLogInfoFailed.
    /// </exception>
    public DTMImportExportData ExportDtm(
        ExportType exportType,
        ExportBehavior behavior)
    {
      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer031);

      DTMImportExportData exportData;

      try
      {
        exportData = this.InvokeExport(exportType, behavior);
      }
      catch (Exception ex)
      {
        string message = DTMContainerResources.DTMContainer033 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, message, ex);
      }

      // The version information is optional. If it cannot be read, the error is only logged and
      // the export still succeeds without it.
      try
      {
        XmlNamespaceManager namespaceManager;
        string dtmInfoXml = this.GetDtmInformation(out namespaceManager);
        XmlDocument dtmInfoXmlDoc = new XmlDocument();
        dtmInfoXmlDoc.LoadXml(dtmInfoXml);
        namespaceManager.AddNamespace("ns", "x-schema:DTMInformationSchema.xml");
        namespaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
        XmlNode dtmInfoVersionNode = dtmInfoXmlDoc.SelectSingleNode("ns:FDT/ns:DtmInfo/fdt:VersionInformation", namespaceManager);
        exportData.DtmInfoVersionInformationNode = dtmInfoVersionNode;
      }
      catch (RuntimeFrameException ex)
      {
        this.LogEvent(LogEventTypeEnum.exception, ex.Message, ex);
      }

      // For the bus address, a single address is used as it is. With several, the first active one
      // wins, and if none is active the first one is used. With null or empty input the address is
      // null.
      BusAddress[] busAddresses = this.DtmData.DeviceBusAddress;
      if (busAddresses == null)
      {
        exportData.BusAddress = null;
      }
      else if (busAddresses.Length == 1)
      {
        exportData.BusAddress = busAddresses[0];
      }
      else
      {
        foreach (BusAddress busAddress in busAddresses)
        {
          if (busAddress.IsActiveBusAddress)
          {
            exportData.BusAddress = busAddress;
            break;
          }
        }
      }

      if (exportData.BusAddress == null)
      {
        exportData.BusAddress = busAddresses != null && busAddresses.Length > 0 ? busAddresses[0] : null;
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer032);

      return exportData;
    }

    /// <summary>
    /// Returns a value indicating whether the DTM is dirty.
    /// </summary>
    /// <returns><see langword="true"/> if the DTM is dirty, otherwise <see langword="false"/>.</returns>
    public bool IsDirty()
    {
      return this.InvokeIsDirty(true);
    }

    /// <summary>
    /// Request disposal of the 1.2.x DTM. After Stopping this object cannot be used anymore.
    /// </summary>
    /// <param name="forced">
    /// Force the container to dispose (true then in every case) or preliminary check for busy(false).
    /// </param>
    public void DisposeRequest(bool forced)
    {
      this.DisposeRequest(forced, true);
    }

    /// <summary>
    /// Waits until the DTM is started.
    /// </summary>
    /// <param name="isGettingParentForChild">
    /// if set to <c>true</c> the wait continues till the DTM is configured.
    /// </param>
    /// <returns>Always <see langword="true"/>.</returns>
    public override bool WaitForStarted(bool isGettingParentForChild = false)
    {
      this.WaitWhileStarting(isGettingParentForChild);
      return true;
    }

    /// <summary>
    /// Waits until the DTM is released.
    /// </summary>
    /// <returns>Always <see langword="true"/>.</returns>
    public override bool WaitForReleased()
    {
      this.WaitWhileDisposing();
      return true;
    }

    /// <summary>
    /// Releases the DTM if it is not active.
    /// </summary>
    /// <returns><see langword="true"/>, if the release was requested, otherwise <see langword="false"/>.</returns>
    public override bool Release()
    {
      if (this.IsActive)
      {
        return false;
      }

      this.DisposeDtmRequest(false);
      return true;
    }

    /// <summary>
    /// Request disposal of the 1.2.x DTM. After Stopping this object cannot be used anymore.
    /// </summary>
    /// <param name="forced">
    /// Force the container to dispose (true then in every case) or preliminary check for busy(false).
    /// </param>
    /// <param name="callPrepareToRelease">Indicates whether the DTM is asked to prepare its release.</param>
    public void DisposeRequest(bool forced, bool callPrepareToRelease)
    {
      // Only a Running container takes a disposal request. Repeated requests, and requests made
      // during or after disposal, are ignored without error.
      if (this.DtmContainerState != DtmContainerState.Running)
      {
        return;
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer001);

      // Any state from onlineParamsToUpload upward counts as online. The manager takes the DTM
      // offline first, so disposal always starts from an offline DTM.
      if (this.DtmState >= DTMStateMachineEnum.onlineParamsToUpload)
      {
        this.Fdt1DtmContainerManager.SetDtmOffline(DtmId, forced);
      }

      // User interfaces are closed before the reference and busy checks, because an open interface
      // can hold a client reference or keep the DTM busy.
      this.CloseAllOpenedUserInterfaces(forced, callPrepareToRelease);

      // If clients still hold references, a request that is not forced fails with a
      // DTMStillInUseException wrapped in a RuntimeFrameException. A forced request only logs a
      // warning and goes on.
      if (this.ClientReferences.HasReference)
      {
        if (!forced)
        {
          string mesg = string.Format(CultureInfo.InvariantCulture, "\n{0}", DTMContainerResources.DTMContainer059);
          throw new RuntimeFrameException(this, mesg, new DTMStillInUseException(this, DtmId, mesg));
        }

        LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMContainer060);
      }

      // A busy DTM blocks a request that is not forced. A forced request logs a warning and
      // disposes the DTM anyway.
      if (this.IsBusyCore)
      {
        if (!forced)
        {
          throw new RuntimeFrameException(this, string.Format(CultureInfo.InvariantCulture, "\n{0}", DTMContainerResources.DTMContainer061));
        }

        LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMContainer062);
      }

      this.DisposeDtmRequest(forced);
    }

    /// <summary>
    /// Deletes the DTM's data and disposes the DTM.
    /// </summary>
    /// <param name="forced">
    /// Force the container to dispose (true) or preliminary check for references and busy (false).
    /// </param>
    public void RemoveAndDisposeDtm(bool forced)
    {
      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer009);

      // Unlike DisposeRequest, the checks here run before the interfaces are closed and before any
      // offline step. A request that is not forced and fails leaves the DTM fully as it was.
      if (!forced)
      {
        if (this.ClientReferences.HasReference)
        {
          string mesg = string.Format(CultureInfo.InvariantCulture, "\n{0}", DTMContainerResources.DTMContainer059);
          throw new DTMStillInUseException(this, DtmId, mesg);
        }

        if (this.IsBusyCore)
        {
          string mesg = string.Format(CultureInfo.InvariantCulture, "\n{0}", DTMContainerResources.DTMContainer061);
          throw new DTMException(this, DtmId, mesg);
        }
      }

      try
      {
        this.CloseAllOpenedUserInterfaces(forced, true);
        this.DeleteAndDisposeDtmRequest(forced);
      }
      catch (Exception ex)
      {
        string mesg = DTMContainerResources.DTMContainer010 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer033);
    }

    /// <summary>
    /// Execute a function.
    /// </summary>
    /// <param name="functionId">A function identifier.</param>
    /// <param name="modal">Show as modal.</param>
    /// <exception cref="System.InvalidOperationException">
    /// If the DTM is in an inappropriate state.
    /// </exception>
    /// <exception cref="EnvironmentBrokenException">
    /// If DTM Dispose failed.
    /// </exception>
    /// <exception cref="DTMNotResponsiveException">
    /// If DTMComPropagation.RPC_E_SERVERCALL_RETRYLATER or
    /// DTM ExternalDataAccess.InvokeDTMFunction returns E_FAIL.
    /// </exception>
    /// <exception cref="DTMClosedException">
    /// If DTMComPropagation.RPC_E_DISCONNECTED.
    /// </exception>
    /// <exception cref="OperationInProgressException">
    /// If user interface is already open.
    /// </exception>
    /// <exception cref="UserInterfaceFailedException">
    /// If user interface cannot be opened.
    /// </exception>
    /// <exception cref="InvalidDtmFunctionIdException">
    /// If DTMComPropagation.NCS_E_DM_NOT_FOUND_ERR_1 ||
    /// DTM ExternalDataAccess.InvokeDTMFunction returns E_INVALIDARG.
    /// </exception>
    /// <exception cref="DTMFunctionException">
    /// If the Dtm has a dtm-internal-error.
    /// </exception>
    public void ExecuteFunction(string functionId, bool modal)
    {
      // A function id can carry a ";noInit" marker, matched without regard to case. The marker is
      // removed, and the text after it plus one separator character becomes the invoke id. For
      // example, "12;noInit;abc" gives function "12" and invoke id "abc".
      int idxOfNoInitDelim = functionId.IndexOf(";noInit", StringComparison.OrdinalIgnoreCase);
      bool noInitiailize = idxOfNoInitDelim > -1;
      string optionalInvokeId = string.Empty;
      if (noInitiailize)
      {
        // The function list is fetched without the cache first, so the lookup below uses the
        // current list.
        GetDtmFunctions(false);                 //Prepare cache
        string parsedFunctionId = functionId.Substring(0, idxOfNoInitDelim);
        int invokeIdStart = idxOfNoInitDelim + ";noInit".Length + 1;
        optionalInvokeId = invokeIdStart <= functionId.Length ? functionId.Substring(invokeIdStart) : string.Empty;
        functionId = parsedFunctionId;
      }

      string message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMContainer020, functionId);
      LogEvent(LogEventTypeEnum.info, message);
      try
      {
        bool optionHasGui = false;
        bool isFunction = false;
        bool isStandardFunction = false;
        bool isDocument = false;

        //Hole function-XmlElement aus functions-Xml-String
        XmlElement prepFunc = this.ExtractFunctionFromFunctionsXml(functionId);
        if (prepFunc == null)
        {
          string mesg = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMContainer022, functionId);
          throw new RuntimeFrameException(this, mesg);
        }

        //Ermittle, ob es sich um Funktion, StandardFunktion oder Dokument handelt
        switch (prepFunc.Name)
        {
          case "Function":
            isFunction = true;
            break;
          case "StandardFunction":
            isStandardFunction = true;
            break;
          case "Document":
            isDocument = true;
            break;
        }

        //Ermittle, ob die Funktion ein Gui hat
        XmlAttribute hasGuiattribute = prepFunc.GetAttributeNode("hasGUI");
        if (hasGuiattribute != null && XmlConvert.ToBoolean(hasGuiattribute.Value))
        {
          optionHasGui = true;
        }

        // Standard functions always open a user interface. Plain functions open one only when
        // hasGUI is true. Documents are opened as documents. An element with any other name does
        // nothing.
        if ((isFunction && optionHasGui) || isStandardFunction)
        {
          this.OpenDtmUserInterface(functionId, prepFunc, modal, noInitiailize, optionalInvokeId);
        }
        else if (isFunction)
        {
          this.InvokeDtmFunction(functionId, prepFunc);
        }
        else if (isDocument)
        {
          this.OpenDtmDocument(functionId, prepFunc);
        }
      }
      catch (EnvironmentBrokenException)
      {
        throw;
      }
      catch (Exception ex)
      {
        string mesg = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMContainer019, functionId);
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }

      message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMContainer021, functionId);
      LogEvent(LogEventTypeEnum.info, message);
    }

    /// <summary>
    /// Gets the documentation available for the function <paramref name="functionId"/>.
    /// </summary>
    /// <param name="functionId">The function id.</param>
    /// <returns>
    /// The Function's documentation as XML. If no documentation is available a string.Empty is returned.
    /// </returns>
    /// <exception cref="DTMNotResponsiveException">
    /// If DTMComPropagation.RPC_E_SERVERCALL_RETRYLATER or
    /// DTM ExternalDataAccess.InvokeDTMFunction returns E_FAIL.
    /// </exception>
    /// <exception cref="DTMClosedException">
    /// If DTMComPropagation.RPC_E_DISCONNECTED.
    /// </exception>
    /// <exception cref="InvalidDtmFunctionIdException">
    /// If DTMComPropagation.NCS_E_DM_NOT_FOUND_ERR_1 ||
    /// DTM ExternalDataAccess.InvokeDTMFunction returns E_INVALIDARG.
    /// </exception>
    /// <exception cref="DTMFunctionException">
    /// If the Dtm has a dtm-internal-error.
    /// </exception>
    public string GetDocumentation(string functionId)
    {
      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer035);

      string documentation;

      try
      {
        OnDtmProgressOperationStarted();

        documentation = this.GetDocumentationXml(functionId);
      }
      finally
      {
        OnDtmProgressOperationStopped();
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer036);

      return documentation;
    }

    /// <summary>
    /// Closes all open dtm user interfaces.
    /// </summary>
    /// <param name="forced">indicates, whether the DTM cannot refuse to close the user interfaces (if false, exceptions may be generated)</param>
    /// <exception cref="InvalidDTMStateException">Thrown if the dtm is not instanced</exception>
    /// <exception cref="RuntimeFrameException">DTM could not close all open user interfaces.</exception>
    public void CloseAllOpenedUserInterfaces(bool forced)
    {
      try
      {
        this.CloseAllOpenedUserInterfaces(forced, true);
      }
      catch (Exception ex)
      {
        string mesg = DTMContainerResources.DTMContainer040 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }
    }

    /// <summary>
    /// Go online.
    /// </summary>
    /// <param name="commChannelContainer">
    /// A communication channel container, <see langword="null"/> if
    /// the DTM isn't expected to perform an online identification.
    /// </param>
    public void SetDtmOnline(CommChannelContainer commChannelContainer)
    {
      //do nothing if the dtm is already online or going online
      if (this.DtmState >= DTMStateMachineEnum.onlineParamsToUpload)
      {
        if (commChannelContainer != null)
        {
          commChannelContainer.Dispose();
        }
        return;
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer041);

      try
      {
        this.DtmOnlineRequest(commChannelContainer);
      }
      catch (Exception ex)
      {
        string mesg = DTMContainerResources.DTMContainer043 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer042);
    }

    /// <summary>
    /// Return to offline state
    /// </summary>
    /// <param name="forced">
    /// Force the container to go offline (true) or preliminary check for busy (false).
    /// </param>
    public void SetDtmOffline(bool forced)
    {
      // A DTM that is already offline, with or without an open user interface, is left alone and
      // no log entry is written.
      if (this.DtmState <= DTMStateMachineEnum.offlineWithOpenUserInterface)
      {
        return;
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer044);

      try
      {
        this.DtmOfflineRequest(forced);
      }
      catch (Exception ex)
      {
        string mesg = DTMContainerResources.DTMContainer046 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer045);
    }

    /// <summary>
    /// Upload parameters from the hardware (DTM only).
    /// </summary>
    public void UploadParameters()
    {
      // The checks run in a fixed order: online support, transfer already running, busy, online
      // state. Each one fails with its own exception type, which callers may depend on.
      if (!this.SupportsOnlineFunctions)
      {
        throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMFunctions013);
      }
      if (this.IsUploadOrDownloadActive)
      {
        throw new InvalidOperationException(DTMContainerResources.DTMContainer024);
      }
      if (this.IsBusy)
      {
        throw new InvalidOperationException(DTMContainerResources.DTMContainer064);
      }
      if (this.DtmState < DTMStateMachineEnum.onlineParamsToUpload)
      {
        throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer047);

      try
      {
        this.UploadParameterRequest();
      }
      catch (Exception ex)
      {
        string mesg = DTMContainerResources.DTMContainer049 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer048);
    }

    /// <summary>
    /// Download parameters to the hardware (DTM only).
    /// </summary>
    public void DownloadParameters()
    {
      if (!this.SupportsOnlineFunctions)
      {
        throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMFunctions013);
      }
      if (this.IsUploadOrDownloadActive)
      {
        throw new InvalidOperationException(DTMContainerResources.DTMContainer024);
      }
      if (this.IsBusy)
      {
        throw new InvalidOperationException(DTMContainerResources.DTMContainer064);
      }
      if (this.DtmState < DTMStateMachineEnum.onlineParamsToUpload)
      {
        throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer050);

      try
      {
        this.DownloadParameterRequest();
      }
      catch (Exception ex)
      {
        string mesg = DTMContainerResources.DTMContainer052 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer051);
    }

    /// <summary>
    /// Cancel a running upload/download operation.
    /// </summary>
    /// <returns>
    /// <see langword="true"/>, if <see cref="UploadParameters"/> or <see cref="DownloadParameters"/>
    /// is running and could be canceled successfully. Otherwise <see langword="false"/>.
    /// </returns>
    /// <exception cref="InvalidOperationException">
    /// If the dtm is not actually running the Upload/Download function.
    /// </exception>
    /// <exception cref="DTMNotResponsiveException">
    /// If the DTM takes to long to start or stop.
    /// </exception>
    /// <exception cref="DTMClosedException">
    /// If a DTM taka an interface while not in a suitable mode.
    /// </exception>
    /// <exception cref="RuntimeFrameException">
    /// Otherwise.
    /// </exception>
    public bool CancelOperation()
    {
      if (!this.IsUploadOrDownloadActive)
      {
        throw new InvalidOperationException(DTMContainerResources.DTMContainer023);
      }

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer053);

      try
      {
        // DTMFunctionNotSupportedException is passed on unwrapped. All other failures are wrapped,
        // and the end of the operation is always logged.
        return this.CancelOperationRequest();
      }
      catch (DTMFunctionNotSupportedException)
      {
        throw;
      }
      catch (Exception ex)
      {
        string mesg = DTMContainerResources.DTMContainer055 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }
      finally
      {
        LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer054);
      }
    }
    /// <summary>
    /// Waits while the DTM is started.
    /// </summary>
    /// <param name="isGettingParentForChild">
    /// if set to <c>true</c> the conditional wait continues till the DTM is configured.
    /// If set to <c>false</c> it continues till an open UI is detected. (Tentative: should be same as configured)
    /// </param>
    public void WaitWhileStarting(bool isGettingParentForChild = false)
    {
      // The method returns at once if the DTM already has the expected state. A parent lookup for
      // a child only needs the DTM to be offline, that is created and configured. Other callers
      // wait until it reaches offlineWithOpenUserInterface.
      DTMStateMachineEnum dtmState = DtmState;
      DTMStateMachineEnum expectedState = isGettingParentForChild
        ? DTMStateMachineEnum.offline/*During start creation and configuration*/
        : DTMStateMachineEnum.offlineWithOpenUserInterface;
      if (dtmState >= expectedState)
      {
        return;
      }

      DynamicWaitEvent tokenSource = new DynamicWaitEvent();
      int sleepTime = 50;//msec
      // There is no timeout. The loop ends only when the state is reached or when the manager
      // holds no container or a different container for this DtmId.
      while (dtmState < expectedState)
      {
        tokenSource.Wait(sleepTime);

        //Check for status change
        dtmState = DtmState;
        
        //Ensure that no changes took place while waiting for this Dtm
        using (DtmContainerHolder holder = Fdt1DtmContainerManager.TryGetDtmContainer(DtmId))
        {
          //A modification to DtmContainer Instance occurs only when the DTM is disposed
          //While old container is waiting new Dtm container instance could have been created
          if (holder == null || holder.DtmContainer != this)
          {
            // The manager removes or replaces a container only after disposal. A missing or different instance means
            // this one was disposed while it waited, so its state will never reach the expected
            // value.
            break;
          }
        }
      }
    }

    /// <summary>
    /// Waits while the DTM is disposing.
    /// </summary>
    public void WaitWhileDisposing()
    {
      // The state is read once before the loop. A container that is not disposing returns at once
      // and is never forced to finalize.
      DtmContainerState oldStatus = this.DtmContainerState;

      DynamicWaitEvent tokenSource = new DynamicWaitEvent();
      int sleepTime = 50;//msec

      // The wait budget is reset before each wait, so each caller gets the full prepare-to-release
      // time and not what an earlier waiter left over.
      ResetPrepareToReleaseWaitTime();

      //We don't want to end up in a monopoly situation and wait for a DTM to disappear
      while (oldStatus == DtmContainerState.DisposeCurrentlyActive &&
             _prepareToReleaseWaitTime > 0)
      {
        tokenSource.Wait(sleepTime);

        //Update Status and Wait Timeout
        oldStatus = this.DtmContainerState;
        // The budget is decreased by the nominal sleep time and not by the real elapsed time, so a
        // slow wait makes the total wait longer than the budget.
        _prepareToReleaseWaitTime -= sleepTime;
      }

      // If the state is still DisposeCurrentlyActive after the budget is used up, the DTM did not
      // finish its release in time, and finalization is forced here.
      if(oldStatus == DtmContainerState.DisposeCurrentlyActive)//timeout occurred
      {
        //Force Finalization
        FinalDispose();
      }
    }

    #region CommChannelInfo related
    /// <summary>
    /// Determines whether the function with ID <paramref name="functionId"/> has the
    /// status 'checked'.
    /// </summary>
    /// <param name="functionId">ID of the function.</param>
    /// <returns><see langword="true"/>, if the function has the status 'checked', otherwise <see langword="false"/>.</returns>
    public bool GetFunctionStatusChecked(int functionId)
    {
      // The id is formatted with the invariant culture so that it matches the functionId attribute
      // text exactly.
      XmlElement funcElement = this.ExtractFunctionFromFunctionsXml(functionId.ToString(CultureInfo.InvariantCulture));
      if (funcElement == null)
      {
        return false;
      }
      // Functions and standard functions are looked up in the parsed function list. If no id there
      // matches, the Status element in the XML is used instead.
      if (funcElement.Name == "Function")
      {
        DTMFunctionXml functions = new DTMFunctionXml(this.DtmFunctionsXml);
        foreach (DTMFunction function in functions.Functions)
        {
          if (function.FunctionID.Equals(functionId))
          {
            return function.Status.IsChecked;
          }
        }
      }
      else if (funcElement.Name == "StandardFunction")
      {
        DTMFunctionXml functions = new DTMFunctionXml(this.DtmFunctionsXml);
        foreach (DTMStandardFunction function in functions.StandardFunctions)
        {
          if (function.FunctionID.Equals(functionId))
          {
            return function.Status.IsChecked;
          }
        }
      }
      XmlNodeList status = funcElement.GetElementsByTagName("Status");
      foreach (XmlNode statusnode in status)
      {
        if (statusnode.Attributes != null)
        {
          XmlAttribute checkedAttr = statusnode.Attributes["checked"];
          return Convert.ToBoolean(checkedAttr.Value);
        }
      }
      return false;
    }
    #endregion

    public string GetMatchingBusAddress(Guid protocolId)
    {
      return XmlFunctions.GetMatchingBusAddress(this.DtmParameterXml, protocolId);
    }
    #endregion public functions


    #region callback functions

    /// <summary>
    /// Called by the dtm container to indicate that a dtm function changed. Raises a <see cref="DtmFunctionChangedEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    public override void OnFunctionChanged(string systemTag)
    {
      base.OnFunctionChanged(systemTag);

      // The cache is cleared before the state check, so a DTM that is not yet offline still loses
      // its old list. The list is only fetched again once it is offline or further.
      ClearCachedFunctions();

      if (this.DtmState < DTMStateMachineEnum.offline)
      {
        return;
      }

      //Refetch list
      this.GetDtmFunctions(false);

      this.RaiseDtmFunctionChangedEvent(systemTag);
    }

    /// <summary>
    /// Called by the dtm container to indicate that a dtm channel function changed. Raises a <see cref="DtmChannelFunctionChangedEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    /// <param name="channelPath">The channel path.</param>
    public override void OnChannelFunctionChanged(string systemTag, string channelPath)
    {
      base.OnChannelFunctionChanged(systemTag, channelPath);

      // Note: This is a workaround for 1.2 DTMs - some do not return the correct systemTag for example in the OnChannelFunctionChanged call.
      if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
      {
        string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "OnChannelFunctionChanged", DtmData.DeviceTypeInfo.Name);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }

      this.RaiseDtmChannelFunctionChangedEvent(systemTag, channelPath);
    }

    /// <summary>
    /// Called by the dtm container to indicate an error message issued by the dtm. Raises a <see cref="DtmErrorEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    /// <param name="errorMessage">The error message.</param>
    public override void OnErrorMessage(string systemTag, string errorMessage)
    {
      base.OnErrorMessage(systemTag, errorMessage);

      // Note: This is a workaround for 1.2 DTMs - some do not return the correct systemTag for example in the OnErrorMessage call.
      if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
      {
        string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "OnErrorMessage", DtmData.DeviceTypeInfo.Name);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }

      this.RaiseDtmErrorEvent(systemTag, errorMessage);
    }

    /// <summary>
    /// Called by the dtm container to indicate that a dtm progress message occured. Raises a <see cref="DtmProgressEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    /// <param name="title">The title.</param>
    /// <param name="percent">The percent.</param>
    /// <param name="show">if set to <c>true</c> [show].</param>
    public override void OnProgress(string systemTag, string title, short percent, bool show)
    {
      base.OnProgress(systemTag, title, percent, show);

      // Note: This is a workaround for 1.2 DTMs - some do not return the correct systemTag for example in the OnProgress call.
      if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
      {
        string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                       "OnProgress", DtmData.DeviceTypeInfo.Name);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }
      
      this.RaiseDtmProgressEvent(systemTag, title, percent, show);

      // A progress report at 100 percent or more that hides the progress display counts as the end
      // of the busy operation.
      if (IsBusy && percent >= 100 && !show)
      {
        SetDtmBusyState(false);
      }
    }

    /// <summary>
    /// Called by the dtm container to indicate that a dtm print occured. Raises a <see cref="DtmPrintEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    /// <param name="functionCall">The functionCall.</param>
    public override void OnPrint(string systemTag, string functionCall)
    {
      base.OnPrint(systemTag, functionCall);

      // Note: This is a workaround for 1.2 DTMs - some do not return the correct systemTag for example in the OnPrint call.
      if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
      {
        string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "OnPrint", DtmData.DeviceTypeInfo.Name);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }

      string functionId = ExtractFunctionIdFromFunctionCall(functionCall);
      // A print call without a function id is logged, and the event is still raised with an empty
      // or null id.
      if(string.IsNullOrEmpty(functionId))
      {
        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainer063, functionCall);
      }

      this.RaiseDtmPrintEvent(systemTag, functionId);
    }

    /// <summary>
    /// Called by the dtm container to indicate that the dtm is required to navigate. Raises a <see cref="DtmNavigationEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    public override void OnNavigation(string systemTag)
    {
      base.OnNavigation(systemTag);

      // Note: This is a workaround for 1.2 DTMs - some do not return the correct systemTag for example in the OnNavigation call.
      if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
      {
        string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "OnNavigation", DtmData.DeviceTypeInfo.Name);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }

      this.RaiseDtmNavigationEvent(systemTag);
    }

    /// <summary>
    /// Called by the dtm container to indicate an audit trail message. Raises a <see cref="DtmAuditTrailEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    /// <param name="logEntry">The log entry.</param>
    public override void OnAuditTrailEvent(string systemTag, string logEntry)
    {
      base.OnAuditTrailEvent(systemTag, logEntry);

      // Note: This is a workaround for 1.2 DTMs - some do not return the correct systemTag for example in the OnAuditTrailEvent call.
      if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
      {
        string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
          "OnAuditTrailEvent", DtmData.DeviceTypeInfo.Name);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }

      this.RaiseDtmAuditTrailEvent(systemTag, logEntry);

      // The audit entry is raised as the raw FDT1 text first and then, if event logging is active,
      // as a transformed FDT2 notification.
      this.TransformAndNotifyAuditTrail(logEntry);
    }

    /// <summary>
    /// Called by the dtm container to indicate that the dtm audit trail ended. Raises a <see cref="DtmAuditTrailEndEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    /// <returns>The result of the base implementation.</returns>
    public override bool OnEndTransaction(string systemTag)
    {
      bool result = base.OnEndTransaction(systemTag);

      // Note: This is a workaround for 1.2 DTMs - some do not return the correct systemTag for example in the OnEndTransaction call.
      if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
      {
        string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "OnEndTransaction",
          DtmData.DeviceTypeInfo.Name);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }

      this.RaiseDtmAuditTrailEndEvent(systemTag);

      return result;
    }

    /// <summary>
    /// Called by the dtm container to indicate that the dtm audit trail started. Raises a <see cref="DtmAuditTrailStartEvent"/>.
    /// </summary>
    /// <param name="systemTag">The system tag.</param>
    /// <returns>The result of the base implementation.</returns>
    public override bool OnStartTransaction(string systemTag)
    {
      bool result = base.OnStartTransaction(systemTag);

      // Note: This is a workaround for 1.2 DTMs - some do not return the correct systemTag for example in the OnStartTransaction call.
      if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
      {
        string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, "OnStartTransaction",
          DtmData.DeviceTypeInfo.Name);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }

      this.RaiseDtmAuditTrailStartEvent(systemTag);

      return result;
    }

    /// <summary>
    /// Occurs when an application having registered with
    /// <see cref="Ralronex.Fdt100.IDTMInformation.RegisterApplication"/> has closed. The DTM has to
    /// unregister after receiving this call.
    /// </summary>
    /// <param name="invokeId">The invoke id.</param>
    public override void OnApplicationClosed(string invokeId)
    {
      base.OnApplicationClosed(invokeId);

      //We should initiate the update of Parameters before anything else is changed!
      this.UpdateCachedDtmParametersXml();

      this.LogSessionInformation(new CloseGuiSessionInfoStrategy(this.DtmDeviceTypeInfo));
    }

    public override XmlDocument ValidateXmlData(string xml, out XmlNamespaceManager namespaceManager)
    {
      return this.FDTValidator.ValidateXmlDataDocument(xml, out namespaceManager);
    }
    #endregion

    #region internal functions

    /// <summary>
    /// Extracts a function (XmlElement) from the functions xml string of the DTM.
    /// </summary>
    /// <param name="functionId">ID of the function.</param>
    /// <returns>
    /// The function or <see langword="null"/>, if the no functions xml string was provided by the DTM or no
    /// function with ID <paramref name="functionId"/> was found.
    /// </returns>
    protected override XmlElement ExtractFunctionFromFunctionsXml(string functionId)
    {
      string functionsXml = this.DtmFunctionsXml;
      if (string.IsNullOrEmpty(functionsXml))
      {
        return null;
      }

      XmlNamespaceManager xmlNamespaceManager;
      XmlDocument xmlDoc = this.ValidateXmlData(functionsXml, out xmlNamespaceManager);

      xmlNamespaceManager.AddNamespace("ns", "x-schema:DTMFunctionsSchema.xml");
      xmlNamespaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
      xmlNamespaceManager.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");

      // The lookup order is standard function, then function, then document. An id that matches
      // both kinds of function resolves to the standard function.
      string xpath = "ns:FDT//ns:StandardFunction[@functionId='" + functionId + "']";
      XmlElement result = (XmlElement)xmlDoc.SelectSingleNode(xpath, xmlNamespaceManager);
      if (result != null)
      {
        return result;
      }

      xpath = "ns:FDT//ns:Function[@functionId='" + functionId + "']";
      result = (XmlElement)xmlDoc.SelectSingleNode(xpath, xmlNamespaceManager);
      if (result != null)
      {
        return result;
      }

      //  If the function is a Document, there can be no match above
      //  The DTM may attach any "?x=y&z=ä" to the function-id of a Document in the descriptor XML. Chop this off.
      string docFilePathFromIdx = functionId;
      // Only the part before the first semicolon is compared with document paths.
      int nIdx = functionId.IndexOf(';');
      if (nIdx >= 0)
      {
        string[] aDocumentLocators = functionId.Split(new[] { ';' }, 2);
        docFilePathFromIdx = aDocumentLocators[0];
      }

      xpath = "ns:FDT//ns:Document";
      XmlNodeList docList = xmlDoc.SelectNodes(xpath, xmlNamespaceManager);
      if (docList != null)
      {
        foreach (object elementObject in docList)
        {
          XmlElement docNode = elementObject as XmlElement;
          if (docNode != null)
          {
            // Paths are lowercased and normalized through Uri before they are compared, so the
            // match does not depend on case or URI formatting.
            string prepurifiedDocFilePath = docNode.GetAttribute("path").ToLower();
            if (!string.IsNullOrEmpty(prepurifiedDocFilePath))
            {
              try
              {
                prepurifiedDocFilePath = new Uri(prepurifiedDocFilePath).ToString();
                if (docFilePathFromIdx.ToLower() == FdtDatatypeHelper.MakeWellFormedUri(prepurifiedDocFilePath))
                {
                  return docNode;
                }
              }
              catch
              {
                // ignored - continue with next description element
              }
            }
          }
        }
      }

      return null;
    }

    #region override
    protected override void StartDtm(bool loadFromDatabase)
    {
      this.LogSessionInformation(new OpenDtmSessionInfoStrategy(this.DtmDeviceTypeInfo));

      base.StartDtm(loadFromDatabase);
    }

    protected override void CloseAllOpenedUserInterfaces(bool forced, bool callPrepareToRelease)
    {
      // The state is read before closing because afterwards it is always false. The close events
      // are logged only if something was open.
      bool currentlyOpenUserInterfaces = this.HasOpenUserInterfaces;
      if (currentlyOpenUserInterfaces)
      {
        LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer038);
      }

      base.CloseAllOpenedUserInterfaces(forced, callPrepareToRelease);

      //Emit Event that All UI's are closed
      if (!currentlyOpenUserInterfaces)
      {
        return;
      }

      this.LogSessionInformation(new CloseGuiSessionInfoStrategy(this.DtmDeviceTypeInfo));

      LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer039);
    }

    protected override bool OpenDtmUserInterface(string functionId, XmlElement xmlData, bool modal, bool noInitialize, string optionalInvokeId)
    {
      this.LogSessionInformation(new OpenGuiSessionInfoStrategy(this.DtmDeviceTypeInfo));

      bool result = base.OpenDtmUserInterface(functionId, xmlData, modal, noInitialize, optionalInvokeId);

      return result;
    }

    protected override void DisposeDtmRequest(bool forced)
    {
      try
      {
        // An uninitialized DTM was never started, so there is nothing to dispose and the container
        // state stays as it is.
        if (this.DtmState != DTMStateMachineEnum.uninitialized)
        {
          // The state is set before the base call so that CanBeDisposed and WaitWhileDisposing see
          // the disposal while it runs.
          this.DtmContainerState = DtmContainerState.DisposeCurrentlyActive;

          base.DisposeDtmRequest(forced);

          this.LogSessionInformation(new CloseDtmSessionInfoStrategy(this.DtmDeviceTypeInfo));

          LogEvent(LogEventTypeEnum.info, DTMContainerResources.DTMContainer002);
        }
      }
      catch (Exception ex)
      {
        // On failure the state goes back to Running so that a later DisposeRequest, which accepts
        // only Running, can try again.
        this.DtmContainerState = DtmContainerState.Running;
        string mesg = DTMContainerResources.DTMContainer008 + "\n(" + ex.Message + ")";
        throw RuntimeFrameException.GetCausalException(this, mesg, ex);
      }
    }

    protected override void DeleteAndDisposeDtmRequest(bool forced)
    {
      try
      {
        if (this.DtmState != DTMStateMachineEnum.uninitialized)
        {
          this.DtmContainerState = DtmContainerState.DisposeCurrentlyActive;

          base.DeleteAndDisposeDtmRequest(forced);

          this.LogSessionInformation(new CloseDtmSessionInfoStrategy(this.DtmDeviceTypeInfo));
        }
      }
      catch (Exception)
      {
        // The state goes back to Running so the delete can be retried. The exception is passed on
        // unwrapped, and RemoveAndDisposeDtm wraps it.
        this.DtmContainerState = DtmContainerState.Running;
        throw;
      }
    }

    protected override void OnActiveProtocolsChanged(IEnumerable<BusCategory> activeProtocols)
    {
      this.RaiseDtmDataChangedEvent();
    }

    /// <summary>
    /// Finalization runs only while the container is in DisposeCurrentlyActive and no other
    /// finalization is in progress, so repeated calls from WaitWhileDisposing,
    /// CheckAndFinalizeContainer or the base class do nothing. The flag is cleared in the finally
    /// block, so only a call that arrives while another is running is skipped.
    /// </summary>
    protected override void FinalDispose()
    {
      try
      {
        #region Idempotency
        //Finalization should be performed
        if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
        {
          return;
        }
        //if finalization is already running skip the call
        if (_finalDispose)
        {
          return;
        }
        #endregion Idempotency

        // The flag is set before the manager is notified, so a call made again from inside
        // OnDtmContainerDisposed or base.FinalDispose returns at the check above instead of
        // running the finalization twice.
        _finalDispose = true;

        //Remove from map
        if (_containerManager != null)
        {
          // The container leaves the manager's map before the base releases the DTM. A later
          // lookup by DtmId therefore gets either no container or a new one, which is what
          // WaitWhileStarting uses to stop waiting on this instance.
          _containerManager.OnDtmContainerDisposed(this);
        }

        base.FinalDispose();
        // The state becomes Disposed only after base.FinalDispose returns. If the base throws, the
        // state stays DisposeCurrentlyActive and a later call can try again.
        this.DtmContainerState = DtmContainerState.Disposed;
      }
      finally
      {
        //now it's possible that another thread can find this object disposed
        _finalDispose = false;
      }
    }
    #endregion

    /// <summary>
    /// Transforms the audit trail event to FDT2 datatype and notify the event.
    /// </summary>
    /// <param name="logEntry">The log entry.</param>
    private void TransformAndNotifyAuditTrail(string logEntry)
    {
      // Without an event logging aspect the FDT2 notification is skipped completely. A failed
      // transform is only logged, at info level.
      if (this.EventLoggingAspect != null)
      {
        AuditTrailTransformer auditTrailTransformer = new AuditTrailTransformer(this, DtmId);
        FdtList<AuditTrailNotification> auditTrailNotification = null;
        try
        {
          auditTrailNotification = auditTrailTransformer.Transform(logEntry);
        }
        catch (Exception x)
        {
          string message = string.Format("Transform the FDT 1 Audit Trail Event XML to FDT2 datatype failed: {0}", x.Message);
          LogEvent(LogEventTypeEnum.info, message);
        }

        if (auditTrailNotification != null)
        {
          AuditTrailEvent newAudit = new AuditTrailEvent(
            GuidConverter.StringToGuid(DtmId),
            auditTrailNotification,
            string.Empty,
            false);

          this.EventLoggingAspect.NotifyAuditTrail(newAudit);
        }
      }
    }

    private void RaiseDtmFunctionChangedEvent(string systemTag)
    {
      Events.OnDtmFunctionChanged(this, systemTag);
    }

    private void RaiseDtmChannelFunctionChangedEvent(string systemTag, string channelPath)
    {
      Events.OnDtmChannelFunctionChanged(this, systemTag, channelPath);
    }

    private void RaiseDtmErrorEvent(string systemTag, string errorMessage)
    {
      Events.OnDtmError(this, systemTag, errorMessage);
    }

    private void RaiseDtmProgressEvent(string systemTag, string title, short percent, bool show)
    {
      Events.OnDtmProgress(this, systemTag, percent, title, show);
    }

    private void RaiseDtmPrintEvent(string systemTag, string functionId)
    {
      Events.OnDtmPrint(this, systemTag, functionId);
    }

    private void RaiseDtmNavigationEvent(string systemTag)
    {
      Events.OnDtmNavigation(this, systemTag);
    }

    private void RaiseDtmAuditTrailStartEvent(string systemTag)
    {
      Events.OnDtmAuditTrailStart(this, systemTag);
    }

    private void RaiseDtmAuditTrailEvent(string systemTag, string logEntry)
    {
      Events.OnDtmAuditTrail(this, systemTag, logEntry);
    }

    private void RaiseDtmAuditTrailEndEvent(string systemTag)
    {
      Events.OnDtmAuditTrailEnd(this, systemTag);
    }

    internal void CheckAndFinalizeContainer()
    {
      //Check: Only for shared instances
      if (DtmThreadingModel == DTMThreadingModelEnum.dtmPerFdtInstance)
      {
        return;
      }

      IFdt1SurrogateController surrogateController = _dtmProcess != null ? _dtmProcess.SurrogateController : null;
      Process dtmSurrogateProcess = _dtmProcess != null ? _dtmProcess.SurrogateProcess : null;
      if (surrogateController == null)
      {
        return;
      }

      try
      {
        // Finalization runs only when the surrogate confirms the DTM was released.
        if (surrogateController.CheckDtmReleased(Fdt1Dtm))
        {
          this.LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase012a);

          FinalDispose();
        }
      }
      catch (Exception checkException)
      {
        this.LogEvent(LogEventTypeEnum.error,
          string.Format("Shutdown DTM failed, got {0} with message: {1}",
            checkException.GetType().Name, checkException.Message));

        // In a process pool the surrogate is killed on any failure. Otherwise an
        // InvalidComObjectException spares the process.
        if (dtmSurrogateProcess != null && !dtmSurrogateProcess.HasExited)
        {
          if (DtmThreadingModel == DTMThreadingModelEnum.dtmProcessPool)
          {
            dtmSurrogateProcess.Kill();
          }
          else
          {
            if (!(checkException is InvalidComObjectException))
            {
              dtmSurrogateProcess.Kill();
            }
          }

        }

        // The container is removed from the manager even when the check failed, so it is not
        // looked up again.
        if (_containerManager != null)
        {
          _containerManager.OnDtmContainerDisposed(this);
        }
      }
    }
    #endregion
  }
}
