namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Xml;
    using Fdt;
    using Fdt.Frame.AuditTrail;
    using Interop;
    using Interop.NativeUtilities;
    using MelmeNix.Runtime;
    using MelmeNix.DtmRuntime;
    using MelmeNix.DtmRuntime.Data;
    using MelmeNix.DtmRuntime.Fdt1.Resources;
    using MelmeNix.DtmRuntime.Fdt1.Transformers;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.Xml;
    using MelmeNix.Runtime.Utilities.Fdt1;
    using MelmeNix.Runtime.Utilities.Fdt3;

    /// <summary>
    /// Represents the instance of a Dtm.
    /// </summary>
    /// <remarks>
    /// Creates a new instance of DtmContainer.
    /// </remarks>
    /// <param name="aspects">
    /// The aspects.
    /// </param>
    /// <param name="dtmContainerManager">
    /// The Dtm container Manager.
    /// </param>
    /// <param name="dtmTopology">
    /// The Dtm Runtime Topology.
    /// </param>
    /// <param name="threadingModel">
    /// The Runtime Threading Model.
    /// </param>
    /// <param name="dataAccessMode">
    /// The data access mode.
    /// </param>
    internal partial class DtmContainerFdt1 :
        DtmSingleDataAccess,
        IDtmActiveProtocolsService,
        IDtmContainer,
        IDtmLifeTime,
        IDtmProgressOperationWatcher
    {
        /// <summary>
        /// Puts the container into the Running state and reads two settings once. One is the online
        /// operation delay, which defaults to 0. The other is a flag, false by default, that raises
        /// the highest DTM state at which CanBeDisposed still allows disposal.
        /// </summary>
        public DtmContainerFdt1(
            IBaseAspects aspects,
            DtmContainerManagerFdt1 dtmContainerManager,
            IDtmRuntimeTopology dtmTopology,
            DTMThreadingModelEnum threadingModel,
            DataAccessModeEnum dataAccessMode) : base(aspects)
        {
            // The cache starts with a null value, so the first read of CommChannelInfos always
            // builds the list from the parameter XML.
            _dtmCommChannelInfos = new WithTimestamp<List<CommChannelInfo>>(null);
            DtmContainerState = DtmContainerState.Running;

            DtmThreadingModel = threadingModel;
            DataAccessMode = dataAccessMode;

            _dtmContainerManagerFdt1 = dtmContainerManager;
            _dtmRuntimeTopology = dtmTopology;

            _dtmOnlineOperationDelay = Settings.GetSetting(r.en(-1262261799), 0);
            // When this flag is true, CanBeDisposed accepts states up to Operational. When it is
            // false, the limit is LoadPayload.
            _disposeDtmInstanceOnOffline = Settings.GetSetting(r.en(-1262262008), false);
        }

        /// <summary>
        /// Running is judged from ExternalDtmState, not DtmState: any state other than
        /// Uninitialized counts.
        /// </summary>
        public bool IsRunning => ExternalDtmState != DTMStateMachineEnum.Uninitialized;

        public string DtmProgId
        {
            get
            {
                // Only an FDT 1 type info provider carries a ProgId. Any other DeviceTypeInfo, or
                // a null one, yields an empty string.
                if (DtmData.DeviceTypeInfo is ITypeInfoProviderFdt1 typeInfo)
                {
                    return typeInfo.DtmProgId;
                }

                return string.Empty;
            }
        } // end of get DtmProgId

        /// <summary>
        /// Passes true to GetDtmFunctions. ExecuteFunction and OnFunctionChanged call the same
        /// method with false.
        /// </summary>
        public string DtmFunctionsXml => GetDtmFunctions(true);

        public string DtmParameterXml
        {
            get
            {
                // The namespace manager from the parse is discarded; only the InnerXml text of the
                // returned node is handed out.
                return GetDtmParametersXml(out _).InnerXml;
            }
            set
            {
                SetDtmParametersXml(value);
            }
        }

        /// <summary>
        /// The explicit IDtmContainer, IDtmLifeTime and IDtmProgressOperationWatcher members below
        /// only forward to the inherited members of the same name, so interface callers see the
        /// same state as the class itself.
        /// </summary>
        string IDtmContainer.DtmId => DtmId;

        string IDtmContainer.SystemGuiLabel => SystemGuiLabel;

        ITypeInfoProvider IDtmContainer.DtmDeviceTypeInfo => DtmDeviceTypeInfo;

        IDtmData IDtmContainer.DtmData => DtmData;

        Referencer IDtmContainer.ClientReferences => ClientReferences;

        Referencer IDtmContainer.TaskReferences => TaskReferences;

        Referencer IDtmContainer.DtmReferences => DtmReferences;

        IDtmProxyEvents IDtmContainer.Events => Events;

        void IDtmContainer.OnDtmUiOpened(string systemTag)
        {
            base.OnDtmUiOpened(systemTag);
        }

        Guid IDtmLifeTime.SystemTag => SystemTag;

        bool IDtmLifeTime.IsActive => IsActive;

        DateTime IDtmLifeTime.LastAccessUtcTime => LastAccessUtcTime;

        /// <summary>
        /// Subscriptions made through IDtmLifeTime are attached to the inherited ActiveStateChanged
        /// event, so both routes reach the same handlers.
        /// </summary>
        event ActiveStateChangedEvent IDtmLifeTime.ActiveStateChanged
        {
            add => ActiveStateChanged += value;

            remove => ActiveStateChanged -= value;
        }

        void IDtmProgressOperationWatcher.OnDtmProgressOperationStarted()
        {
            base.OnDtmProgressOperationStarted();
        }

        void IDtmProgressOperationWatcher.OnDtmProgressOperationStopped()
        {
            base.OnDtmProgressOperationStopped();
        }

        /// <summary>
        /// Reads and writes go straight to the base ActiveProtocols, so this service shares that
        /// one collection with the base class.
        /// </summary>
        IReadOnlyCollection<BusProtocol> IDtmActiveProtocolsService.ActiveProtocols
        {
            get => base.ActiveProtocols;
            set => base.ActiveProtocols = value;
        }

        public string DtmInformationXml => GetDtmInformation(out _);

        /// <summary>
        /// Gets a value indicating whether the Dtm supports the FDT 1.x online and offline functions.
        /// </summary>
        public bool SupportsOnlineFunctions => Fdt12XDtmObject is Ralronex.Fdt100.IDtmOnlineParameter;

        /// <summary>
        /// Gets the process id of current DTM (Single Instance DTM only).
        /// </summary>
        public int DtmProcessId => base.DtmProcessId;

        /// <summary>
        /// Gets a value indicating whether the Dtm is busy or not.
        /// </summary>
        public bool IsBusy => IsBusyCore;

        /// <summary>
        /// Fixed at construction from the settings; it does not change later.
        /// </summary>
        public int DtmOnlineOperationDelay => _dtmOnlineOperationDelay;

        /// <summary>
        /// Looks up this DTM's topology node, preliminary nodes included, by DtmId. The result is
        /// false when no node exists, and true as soon as any parent's system tag is active in the
        /// container manager.
        /// </summary>
        public bool HasActiveParent
        {
            get
            {
                ITopologyNode currentNode = FindDtmNodeInTopology();
                return currentNode != null && currentNode.ParentNodes.Any((node) => _dtmContainerManagerFdt1.IsDtmActive(node.SystemTag));
            }
        }

        /// <summary>
        /// Same lookup as HasActiveParent, applied to the child nodes instead of the parents.
        /// </summary>
        public bool HasActiveChild
        {
            get
            {
                ITopologyNode currentNode = FindDtmNodeInTopology();
                return currentNode != null && currentNode.ChildNodes.Any((node) => _dtmContainerManagerFdt1.IsDtmActive(node.SystemTag));
            }
        }

        /// <summary>
        /// The cached channel list is rebuilt when it is null, when it is empty, or when its
        /// timestamp is older than the current parameter XML timestamp. Example: cache stamped 5,
        /// parameter timestamp 7, so the list is rebuilt and stamped 7; a later read while the
        /// timestamp is still 7 returns the cached list. A DTM with zero channels is re-read on
        /// every access, because Count == 0 always triggers a rebuild.
        /// </summary>
        public IReadOnlyCollection<CommChannelInfo> CommChannelInfos
        {
            get
            {
                // The timestamp is read once, so the value compared and the value stored with the
                // new list are the same.
                long actDtmParameterXmlTS = DtmParameterXmlTimestamp;
                if (_dtmCommChannelInfos.Value == null || _dtmCommChannelInfos.Value.Count == 0 ||
                    _dtmCommChannelInfos.Timestamp < actDtmParameterXmlTS)
                {
                    _dtmCommChannelInfos.SetValueAndTimestamp(GetDtmCommChannelInfoXml(), actDtmParameterXmlTS);
                }

                return _dtmCommChannelInfos.Value;
            }
        }

        /// <summary>
        /// Disposal is refused while a dispose is already running, while the DTM state is above the
        /// allowed maximum, or while the DTM is busy.
        /// </summary>
        protected override bool CanBeDisposed
        {
            get
            {
                if (DtmContainerState == DtmContainerState.DisposeCurrentlyActive)
                {
                    return false;
                }

                // The maximum depends on the setting read in the constructor. With the flag false,
                // any state that compares greater than LoadPayload blocks disposal.
                DTMStateMachineEnum maxDtmState = _disposeDtmInstanceOnOffline ? DTMStateMachineEnum.Operational : DTMStateMachineEnum.LoadPayload;
                if (DtmState > maxDtmState)
                {
                    return false;
                }

                return !IsBusyCore;
            }
        }

        /// <summary>
        /// Uses FindNodeWithPreliminary, so a node that is not yet committed to the topology is
        /// found as well.
        /// </summary>
        private ITopologyNode FindDtmNodeInTopology()
        {
            return _dtmRuntimeTopology.FindNodeWithPreliminary(DtmId);
        }

        #region Implementation of IDtmContainer

        /// <summary>
        /// Start a new Dtm.
        /// </summary>
        /// <param name="dtmData">Data to load.</param>
        public void StartNewDtm(IDtmData dtmData)
        {
            DtmData = dtmData;
            DtmDataFdt1 = dtmData as IDtmDataFdt1 ?? throw new ArgumentException(nameof(dtmData), r.en(-1262262120));
            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer003);
            try
            {
                DtmContainerState = DtmContainerState.Running;

                // Persistent data is imported at start only when PersistentData and its
                // InstanceData are both non-null and InstanceData holds at least one item. The
                // result is handed to StartDtm.
                bool dtmSupportsPersistentDataImport = dtmData.PersistentData != null && dtmData.PersistentData.InstanceData != null && dtmData.PersistentData.InstanceData.Any();
                StartDtm(dtmSupportsPersistentDataImport);
            }
            catch (EnvironmentBrokenException)
            {
                throw;
            }
            catch (Exception e)
            {
                var myMsg = DtmContainerResources.DTMContainer004 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, myMsg, e);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer025);
        }

        /// <summary>
        /// Differs from the other StartNewDtm overload in three ways: it always starts without a
        /// persistent data import, it wraps every exception including EnvironmentBrokenException,
        /// and it applies a one-off target state and FDT version.
        /// </summary>
        public void StartNewDtm(IDtmData dtmData, DTMStateMachineEnum finalDtmState, FDTVersion optionalFdtVersionToCallEnvironmentFor)
        {
            DtmData = dtmData;
            DtmDataFdt1 = dtmData as IDtmDataFdt1 ?? throw new ArgumentException(nameof(dtmData), r.en(-1262262020));

            // in DTM specification see - FDT Core - 3.7.1.2 ActivateDTM 
            FinalDtmState = finalDtmState;
            FdtVersionToCallEnvironmentFor = optionalFdtVersionToCallEnvironmentFor;

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer003);
            try
            {
                DtmContainerState = DtmContainerState.Running;
                StartDtm(false);
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer004 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }
            finally
            {
                // Resetting in finally means a failed start cannot leave the one-off target state
                // or FDT version behind for the next start or load.
                FinalDtmState = DTMStateMachineEnum.Operational;
                FdtVersionToCallEnvironmentFor = null;
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer025);
        }

        /// <summary>
        /// Loading always starts the DTM with StartDtm(true), whatever the content of the
        /// persistent data.
        /// </summary>
        public void LoadDtm(IDtmData dtmData)
        {
            DtmData = dtmData;
            DtmDataFdt1 = dtmData as IDtmDataFdt1 ?? throw new ArgumentException(nameof(dtmData), r.en(-1262262025));

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer005);
            DtmContainerState = DtmContainerState.Running;
            try
            {
                StartDtm(true);
            }
            catch (EnvironmentBrokenException)
            {
                throw;
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer011 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer026);
        }

        /// <summary>
        /// Like LoadDtm, but for one start the DTM runs up to finalDtmState with the given FDT
        /// version. This overload also wraps EnvironmentBrokenException.
        /// </summary>
        public void LoadDtm(IDtmData dtmData, DTMStateMachineEnum finalDtmState, FDTVersion optionalFdtVersionToCallEnvironmentFor)
        {
            DtmData = dtmData;
            DtmDataFdt1 = dtmData as IDtmDataFdt1 ?? throw new ArgumentException(nameof(dtmData), r.en(-1262262038));
            // in DTM specification see - FDT Core - 3.7.1.2 ActivateDTM 
            FinalDtmState = finalDtmState;
            FdtVersionToCallEnvironmentFor = optionalFdtVersionToCallEnvironmentFor;

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer005);
            try
            {
                DtmContainerState = DtmContainerState.Running;
                StartDtm(true);
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer011 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }
            finally
            {
                FinalDtmState = DTMStateMachineEnum.Operational;
                FdtVersionToCallEnvironmentFor = null;
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer026);
        }

        /// <summary>
        /// The access mode check reads DataAccessMode through DtmContainerManagerFdt1, not the
        /// DataAccessMode this container received in its constructor. With NoDataAccess the method
        /// throws before anything is logged or saved.
        /// </summary>
        public void SaveDtm()
        {
            if (DtmContainerManagerFdt1.DataAccessMode == DataAccessModeEnum.NoDataAccess)
            {
                throw new InvalidDataAccessModeException(this, DtmContainerResources.DTMContainer018);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer006);

            InvokePersistSave();

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer027);
        }

        /// <summary>
        /// Returns true only when StartDtm finished in this call. A missing DTM installation is
        /// swallowed when behavior.SucceedEvenDtmNotInstalled is set, and the result is then false.
        /// Every other failure is wrapped with DTMContainer030.
        /// </summary>
        public bool ImportDtm(IDtmData dtmData, DTMImportExportData importData, ImportBehavior behavior)
        {
            DtmData = dtmData;
            DtmDataFdt1 = dtmData as IDtmDataFdt1 ?? throw new ArgumentException(nameof(dtmData), r.en(-1262262051));

            DtmContainerState = DtmContainerState.Running;
            var dtmActivated = false;
            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer028);

            // Without persistent data nothing is imported. The DTM is only started, with
            // StartDtm(false), unless behavior.NotStartDtm is set, in which case the method
            // returns false straight away.
            if (importData.DTMPersistentData == null)
            {
                if (!behavior.NotStartDtm)
                {
                    try
                    {
                        StartDtm(false);
                        dtmActivated = true;
                    }
                    catch (DTMNotInstalledException)
                    {
                        if (!behavior.SucceedEvenDtmNotInstalled)
                        {
                            throw;
                        }
                    }
                    catch (Exception e)
                    {
                        var e1 = DtmContainerResources.DTMContainer030 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                        throw RuntimeFrameException.GetCausalException(this, e1, e);
                    }
                }

                LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer029);
                return dtmActivated;
            }

            // The order depends on the format. For non-XML data the import runs first and the DTM
            // is then started with StartDtm(true). For XML data the DTM is started with
            // StartDtm(false) first and the data is imported afterward.
            if (importData.DTMExportFormat != DTMDataFormatEnum.XmlData)
            {
                // raw data means: NO backup/restore functionality supported; persist payload data
                try
                {
                    InvokeImport(importData, behavior);

                    if (!behavior.NotStartDtm)
                    {
                        StartDtm(true);
                        dtmActivated = true;
                    }
                }
                catch (DTMNotInstalledException)
                {
                    if (!behavior.SucceedEvenDtmNotInstalled)
                    {
                        throw;
                    }
                }
                catch (Exception e)
                {
                    var e1 = DtmContainerResources.DTMContainer030 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                    throw RuntimeFrameException.GetCausalException(this, e1, e);
                }
            }
            else
            {
                // should be xml data and automatically supports backup/restore function
                try
                {
                    // When NotStartDtm is set, InvokeImport still runs below on a DTM that was not
                    // started here.
                    if (!behavior.NotStartDtm)
                    {
                        StartDtm(false);
                        dtmActivated = true;
                    }

                    InvokeImport(importData, behavior);
                }
                catch (DTMNotInstalledException)
                {
                    if (!behavior.SucceedEvenDtmNotInstalled)
                    {
                        throw;
                    }
                }
                catch (Exception e)
                {
                    var e1 = DtmContainerResources.DTMContainer030 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                    throw RuntimeFrameException.GetCausalException(this, e1, e);
                }
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer029);
            return dtmActivated;
        }

        /// <summary>
        /// Export runs first. The DTM information is then read for its version node, and finally
        /// one bus address is chosen from DtmDataFdt1 and stored in the result.
        /// </summary>
        public DTMImportExportData ExportDtm(ExportType exportMode, ExportBehavior behavior)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer031);

            DTMImportExportData exportData;

            try
            {
                exportData = InvokeExport(exportMode, behavior);
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer033 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }

            // Getting the bus address of the DTM after an export is now done after the export is done.
            // get the active bus address and store in exportData - if there is one
            try
            {
                // Only RuntimeFrameException from reading or parsing the DTM information is logged
                // as Severe and ignored. Any other exception leaves the method even though the
                // export has already succeeded.
                var xml = GetDtmInformation(out var namespaceManager);
                // A null XmlResolver keeps LoadXml from resolving external DTDs or entities
                // referenced by the DTM information.
                var dtmXDoc = new XmlDocument { XmlResolver = null };
                dtmXDoc.LoadXml(xml);
                namespaceManager.AddNamespace(@"fdt", @"http://www.fdt-interface.org/FDT/fdtDeviceTypes");
                namespaceManager.AddNamespace(@"df2", @"http://www.fdt-interface.org/DF2/fdtHelperTypes");

                // SelectSingleNode returns null when the node is absent, so
                // DtmInfoVersionInformationNode may be null.
                var dtmInfoXmlNode = dtmXDoc.SelectSingleNode(@"fdt:DTMInfo/fdt:VersionInformation", namespaceManager);
                exportData.DtmInfoVersionInformationNode = dtmInfoXmlNode;
            }
            catch (RuntimeFrameException rfe)
            {
                LogEvent(LogEventTypeEnum.Severe, rfe.Message, rfe);
            }

            // Choice of bus address: a null array gives null, a single entry is taken whatever its
            // active flag, and with several entries the first one flagged active wins. Example:
            // three addresses with the second one active gives the second.
            var busAddressesFdt1 = DtmDataFdt1.BusAddressFdt1;
            if (busAddressesFdt1 == null)
            {
                exportData.BusAddress = null;
            }
            else if (busAddressesFdt1.Length == 1)
            {
                exportData.BusAddress = busAddressesFdt1[0];
            }
            else
            {
                foreach (BusAddress busAddress in busAddressesFdt1)
                {
                    if (busAddress.IsActiveBusAddress)
                    {
                        exportData.BusAddress = busAddress;
                        break;
                    }
                }
            }

            // Fallback when none of several addresses is active: the first entry is used. Example:
            // three addresses, none active, gives index 0. A null array still gives null, because
            // of the ?. check.
            if (exportData.BusAddress == null)
            {
                exportData.BusAddress = busAddressesFdt1?.Length > 0 ? busAddressesFdt1[0] : null;
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer032);

            return exportData;
        }

        /// <summary>
        /// Passes true to InvokeIsDirty.
        /// </summary>
        public bool IsDirty()
        {
            return InvokeIsDirty(true);
        }

        /// <summary>
        /// The public overload always asks for the DTM user interfaces to be stopped.
        /// </summary>
        public void DisposeRequest(bool forceReleaseRequest)
        {
            DisposeRequest(forceReleaseRequest, true);
        }
        #endregion

        #region Implementation of IDtmActiveProtocolsService
        /// <summary>
        /// This method is called at the end of the DTM activation process,
        /// if the DTM supports protocol reactive components.
        /// </summary>
        public bool InitializeActiveProtocols()
        {
            // method is called by DtmContainerManagerService during loading DTM.
            // not used by FDT 1.2 DTMs, just FDT 2.0 DTMs.
            return false;
        }

        public void SetActiveProtocolsToDtm(IEnumerable<BusProtocol> busProtocols)
        {
            //fdt 1.2 dtms doesn dont support FDT V2 concept, but device tag needs to be supported.
        }
        #endregion

        #region Implementation of IDtmLifeTime

        /// <summary>
        /// Returns true no matter how the wait ended, whether the state was reached or the
        /// container was replaced. olineMode selects the Syntax state as the target instead of
        /// LoadPayload.
        /// </summary>
        public bool WaitForStarted(bool olineMode = false)
        {
            WaitWhileStarting(olineMode);
            return true;
        }

        /// <summary>
        /// Returns true even when the wait ended because the time budget ran out and FinalDispose
        /// was forced.
        /// </summary>
        public bool WaitForReleased()
        {
            WaitWhileDisposing();
            return true;
        }

        #endregion

        #region Implementation of BusAddress

        /// <summary>
        /// Consider the topology is loaded after the Dtm. As a consequence at the Dtm load time, the bus address shall not be initialized.
        /// </summary>
        public void InitializeBusAddressAfterLoad()
        {
        }

        /// <summary>
        /// Set Active Busaddress Instance.
        /// </summary>
        /// <param name="childDtmSystemTag"></param>
        /// <param name="parentDtmSystemTag"></param>
        public void SetActiveBusAddressInstance(string childDtmSystemTag, string parentDtmSystemTag)
        {
            var busAddresses = GetBusAddress(true, false);
            if (busAddresses == null || busAddresses.Length == 0)
            {
                return;
            }

            if (busAddresses.Length == 1)
            {
                busAddresses[0].IsActiveBusAddress = true;
                DtmData.CurrentBusAddressString = busAddresses[0].BusAddressString;
                return;
            }

            // get the matching channels from our topology object,
            var dtmParaXml = DtmParameterXml;

            // The topology here is resolved from IocContainer, not taken from _dtmRuntimeTopology.
            // First() throws InvalidOperationException when no matching protocol is returned, and
            // that exception leaves this method.
            var parentProtocolId = IocContainer.Resolve<IDtmRuntimeTopology>()
                .GetMatchingProtocolsWithParentChannel(DtmDeviceTypeInfo, childDtmSystemTag, parentDtmSystemTag)
                .First().ProtocolId;
            string busAddressValue = XmlFunctions.GetMatchingBusAddress(dtmParaXml, parentProtocolId);
            // This sentinel value means no address in the parameter XML matched the protocol.
            // Returning here leaves every active flag and CurrentBusAddressString unchanged.
            if (busAddressValue.Equals(r.en(-1262259677)))
            {
                // this means we didn't find a match -> do nothing
                return;
            }

            DtmData.CurrentBusAddressString = busAddressValue;
            // The comparison is an exact, case-sensitive string match. Each non-matching address
            // is cleared, so if none matches, every flag ends up false while
            // CurrentBusAddressString still holds the new value.
            foreach (var busAddress in busAddresses)
            {
                busAddress.IsActiveBusAddress = busAddress.BusAddressString.Equals(busAddressValue);
            }
        }

        /// <summary>
        /// Close all opened user interfaces and releases Dtm if there are no more references.
        /// </summary>
        /// <returns>True if Dtm was released, false otherwise.</returns>
        public bool Release()
        {
            // While the DTM is active nothing happens and the result is false. Otherwise
            // DisposeDtmRequest runs directly, without the offline step, the user interface
            // closing or the reference checks that DisposeRequest performs.
            if (IsActive)
            {
                return false;
            }

            DisposeDtmRequest(false);
            return true;
        }
        #endregion

        /// <summary>
        /// Works only in the Running state, so a call made while a dispose is running, or after
        /// one, returns quietly. The order is: go offline if the DTM is Online or higher, close
        /// user interfaces, then check references and busy state. Without the force flag a
        /// remaining reference or a busy DTM throws; with it each is logged as a Warning and
        /// disposal goes on.
        /// </summary>
        public void DisposeRequest(bool forceReleaseRequest, bool stopDtmUi)
        {
            if (DtmContainerState != DtmContainerState.Running)
            {
                return;
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer001);

            if (DtmState >= DTMStateMachineEnum.Online)
            {
                DtmContainerManagerFdt1.SetDtmOffline(SystemTag, forceReleaseRequest);
            }

            CloseAllOpenedUserInterfaces(forceReleaseRequest, stopDtmUi);

            if (ClientReferences.HasReference)
            {
                if (!forceReleaseRequest)
                {
                    var myMsg =
                        string.Format(
                            CultureInfo.InvariantCulture,
                            r.en(-1262262233),
                            DtmContainerResources.DTMContainer059);

                    // The still-in-use case is reported as a RuntimeFrameException whose inner
                    // exception is a DTMStillInUseException, so callers can inspect the cause.
                    throw new RuntimeFrameException(this, myMsg, new DTMStillInUseException(this, DtmId, myMsg));
                }

                LogEvent(
                    LogEventTypeEnum.Warning,
                    DtmContainerResources.DTMContainer060);
            }

            if (IsBusyCore)
            {
                if (!forceReleaseRequest)
                {
                    throw new RuntimeFrameException(
                        this,
                        string.Format(
                            CultureInfo.InvariantCulture,
                            r.en(-1262262233),
                            DtmContainerResources.DTMContainer061));
                }

                LogEvent(
                    LogEventTypeEnum.Warning,
                    DtmContainerResources.DTMContainer062);
            }

            DisposeDtmRequest(forceReleaseRequest);
        }

        public void LogDtmEvent(LogEventTypeEnum logEventType, string message, params object[] data)
        {
            // DtmSystemGuiLabel is filled from DtmData.XmlParameterTag, not from SystemGuiLabel.
            var logEvent = new LogEvent
            {
                Type = logEventType,
                Source = InternalModuleInfo.ModuleName,
                DtmId = DtmId,
                DtmSystemGuiLabel = DtmData.XmlParameterTag,
                Message = message,
                Data = data
            };

            LogEvent(logEvent);
        }

        /// <summary>
        /// Unlike DisposeRequest, the reference and busy checks run before any user interface is
        /// closed, the DTM is not set offline first, and the two check exceptions are thrown
        /// without wrapping. Only failures from closing or deleting are wrapped with
        /// DTMContainer010.
        /// </summary>
        public void RemoveAndDisposeDtm(bool forceReleaseRequest)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer009);

            if (!forceReleaseRequest)
            {
                if (ClientReferences.HasReference)
                {
                    var myMsg =
                        string.Format(
                            CultureInfo.InvariantCulture,
                            r.en(-1262262233),
                            DtmContainerResources.DTMContainer059);

                    throw new DTMStillInUseException(this, DtmId, myMsg);
                }

                if (IsBusyCore)
                {
                    var myMsg =
                        string.Format(
                            CultureInfo.InvariantCulture,
                            r.en(-1262262233),
                            DtmContainerResources.DTMContainer061);

                    throw new DTMException(this, DtmId, myMsg);
                }
            }

            try
            {
                CloseAllOpenedUserInterfaces(forceReleaseRequest, true);
                DeleteAndDisposeDtmRequest(forceReleaseRequest);
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer010 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer033);
        }

        public void ExecuteFunction(string functionId, bool isDisableSiMainWindow)
        {
            XmlElement functionElement;
            string node;
            // A separator inside functionId marks an appended submenu id. Its absence means plain
            // function id, which the code calls hasValidFunctionId = false.
            int indexOfSeperator = functionId.IndexOf(r.en(-1262263759), StringComparison.OrdinalIgnoreCase);
            string loggingMsg;
            bool hasValidFunctionId = indexOfSeperator > -1;
            string submenuId = string.Empty;

            if (hasValidFunctionId)
            {
                // remove the submenu id from the function id
                GetDtmFunctions(false);
                string idString = functionId.Substring(0, indexOfSeperator);
                // The submenu id begins eight characters after the start of the separator.
                // Example: separator at index 2 gives an id of characters 0–1 and a submenu id
                // from index 10. This runs outside the try, so an ArgumentOutOfRangeException from
                // Substring is not wrapped.
                submenuId = functionId.Substring(indexOfSeperator + 7 + 1);
                functionId = idString;
            }

            loggingMsg = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMContainer020, functionId);
            LogEvent(LogEventTypeEnum.Debug, loggingMsg);

            try
            {
                bool hasOnlineFunction = false;
                bool hasUiFunction = false;
                bool hasDocFunction = false;

                // An unknown id throws RuntimeFrameException inside the try. The general catch
                // then wraps it again with DTMContainer019.
                functionElement = ExtractFunctionFromFunctionsXml(functionId);
                if (functionElement == null)
                {
                    var msg = string.Format(
                        CultureInfo.InvariantCulture,
                        DtmContainerResources.DTMContainer022,
                        functionId);
                    throw new RuntimeFrameException(this, msg);
                }

                // The element name selects one of three kinds. Any other name leaves all three
                // flags false, so nothing runs, yet the success message is still logged.
                node = functionElement.Name;
                if (node == r.en(-1262258552))
                {
                    hasOnlineFunction = true;
                }
                else if (node == r.en(-1262258527))
                {
                    hasUiFunction = true;
                }
                else if (node == r.en(-1262258433))
                {
                    hasDocFunction = true;
                }

                XmlAttribute dynamicAttribute = functionElement.GetAttributeNode("dynamicDataRequired");
                bool dynamicDataRequired = false;
                if (dynamicAttribute != null)
                {
                    // XmlConvert.ToBoolean accepts only "true", "false", "1" and "0". Any other
                    // value throws FormatException, which is wrapped below.
                    dynamicDataRequired = System.Xml.XmlConvert.ToBoolean(dynamicAttribute.Value);
                }

                // UI functions, and online functions that need dynamic data, open a user
                // interface. Only online functions without that attribute are invoked directly.
                if ((hasOnlineFunction && dynamicDataRequired) || hasUiFunction)
                {
                    OpenDtmUserInterface(functionId, functionElement, isDisableSiMainWindow, hasValidFunctionId, submenuId);
                }
                else if (hasOnlineFunction)
                {
                    InvokeDtmFunction(functionId, functionElement);
                }
                else if (hasDocFunction)
                {
                    OpenDtmDocument(functionId, functionElement);
                }
            }
            catch (EnvironmentBrokenException)
            {
                throw;
            }
            catch (Exception e)
            {
                var e1 = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMContainer019, functionId);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }

            loggingMsg = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMContainer021, functionId);
            LogEvent(LogEventTypeEnum.Debug, loggingMsg);
        }

        public string GetDocumentation(string languageCode)
        {
            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer035);

            string ret;

            try
            {
                // The progress operation brackets the call, and the stop runs in finally even when
                // GetDocumentationXml throws. Exceptions from that call are not wrapped.
                OnDtmProgressOperationStarted();

                ret = GetDocumentationXml(languageCode);
            }
            finally
            {
                OnDtmProgressOperationStopped();
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer036);

            return ret;
        }

        /// <summary>
        /// Public entry point: user interfaces are always stopped, and any failure is wrapped with
        /// DTMContainer040.
        /// </summary>
        public void CloseAllOpenedUserInterfaces(bool forceAllClose)
        {
            try
            {
                CloseAllOpenedUserInterfaces(forceAllClose, true);
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer040 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }
        }

        public void SetDtmOnline(ICommChannelContainer commChannelContainer)
        {
            // When the DTM is already Online or higher, the passed channel container is disposed
            // here, because it will not be used. The method takes ownership of it in both
            // branches.
            if (DtmState >= DTMStateMachineEnum.Online)
            {
                commChannelContainer?.Dispose();
                return;
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer041);

            try
            {
                DtmOnlineRequest(commChannelContainer);
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer043 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer042);
        }

        public void SetDtmOffline(bool forceExecution)
        {
            // check it the CommChannel is live; if not there is no hardware
            if (DtmState <= DTMStateMachineEnum.LoadPayload)
            {
                return;
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer044);
            try
            {
                DtmOfflineRequest(forceExecution);
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer046 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer045);
        }

        /// <summary>
        /// Preconditions are checked in this order, each with its own exception type, and all
        /// before logging, so none of them is wrapped: online functions supported, no upload or
        /// download running, not busy, state at least Online.
        /// </summary>
        public void UploadParameters()
        {
            if (!SupportsOnlineFunctions)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMFunctions013);
            }

            if (IsUploadOrDownloadActive)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMContainer024);
            }

            if (IsBusy)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMContainer064);
            }

            if (DtmState < DTMStateMachineEnum.Online)
            {
                throw new InvalidDTMStateException(
                    this,
                    DtmId,
                    ExternalDtmState,
                    RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer047);
            try
            {
                UploadParameterRequest();
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer049 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer048);
        }

        /// <summary>
        /// Same preconditions and order as UploadParameters, followed by a download request.
        /// </summary>
        public void DownloadParameters()
        {
            if (!SupportsOnlineFunctions)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMFunctions013);
            }

            if (IsUploadOrDownloadActive)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMContainer024);
            }

            if (IsBusy)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMContainer064);
            }

            if (DtmState < DTMStateMachineEnum.Online)
            {
                throw new InvalidDTMStateException(
                    this,
                    DtmId,
                    ExternalDtmState,
                    RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer050);
            try
            {
                DownloadParameterRequest();
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer052 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer051);
        }

        /// <summary>
        /// Valid only while an upload or download runs. DTMFunctionNotSupportedException passes
        /// through unwrapped, and the end message is logged in finally even when cancelling fails.
        /// </summary>
        public bool CancelOperation()
        {
            if (!IsUploadOrDownloadActive)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMContainer023);
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer053);

            try
            {
                return CancelOperationRequest();
            }
            catch (DTMFunctionNotSupportedException)
            {
                throw;
            }
            catch (Exception e)
            {
                var e1 = DtmContainerResources.DTMContainer055 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }
            finally
            {
                LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer054);
            }
        }

        public void WaitWhileStarting(bool olineMode = false)
        {
            var dtmState = DtmState;
            // Online mode waits for Syntax; otherwise LoadPayload is enough. A DTM already at or
            // past the target returns at once, without creating a wait helper.
            var waitUntilDtmState = olineMode ? DTMStateMachineEnum.Syntax : DTMStateMachineEnum.LoadPayload;
            if (dtmState >= waitUntilDtmState)
            {
                return;
            }

            var waitHelper = new DynamicWaitEvent(true);
            var waitTime = 50;

            // Polls every 50 ms with no time limit. Only reaching the target state, or the manager
            // holding a different container for this system tag, ends the wait. A null holder does
            // not end it.
            while (dtmState < waitUntilDtmState)
            {
                waitHelper.Wait(waitTime);
                dtmState = DtmState;

                // The holder returned by the manager is disposed after each check through using.
                using (var dtmContainerHolder = DtmContainerManagerFdt1.TryGetDtmContainer(SystemTag))
                {
                    if ((dtmContainerHolder != null) && (dtmContainerHolder.DtmContainer != this))
                    {
                        break;
                    }
                }
            }
        }

        public void WaitWhileDisposing()
        {
            var containerState = DtmContainerState;
            var waitHelper = new DynamicWaitEvent(true);
            var waitTime = 50;
            // The wait budget is reset first and lowered by 50 on each pass. Example: a budget of
            // 200 allows at most four waits of 50 ms. If the state was not DisposeCurrentlyActive
            // on entry, the method neither waits nor disposes.
            ResetPrepareToReleaseWaitTime();
            while ((containerState == DtmContainerState.DisposeCurrentlyActive) && (_prepareToReleaseWaitTime > 0))
            {
                waitHelper.Wait(waitTime);
                _prepareToReleaseWaitTime -= waitTime;

                containerState = DtmContainerState;
            }

            // A dispose still pending after the budget runs out is completed here by FinalDispose.
            if (containerState == DtmContainerState.DisposeCurrentlyActive)
            {
                //Enviroment does not respond on PrepareToRelease method, execute forced dispose
                FinalDispose();
            }
        }

        /// <summary>
        /// Check whether the current function is Checked or not.
        /// </summary>
        /// <param name="functionId">The function id.</param>
        /// <returns>True if the function is checked, false otherwise.</returns>
        public bool GetFunctionStatusChecked(int functionId)
        {
            XmlElement functionElement = ExtractFunctionFromFunctionsXml(functionId.ToString(CultureInfo.InvariantCulture));
            if (functionElement == null)
            {
                return false;
            }

            string node = functionElement.Name;
            if (node == r.en(-1262258552))
            {
                // DtmFunctionsXml calls GetDtmFunctions(true) and is parsed anew on every call;
                // the parsed list is not kept.
                var onlineFunctionsXml = new DTMFunctionXml(DtmFunctionsXml);
                foreach (DTMFunction function in onlineFunctionsXml.Functions)
                {
                    if (function.FunctionID.Equals(functionId))
                    {
                        return function.Status.IsChecked;
                    }
                }
            }
            else if (node == r.en(-1262258527))
            {
                var offlineFunctionsXml = new DTMFunctionXml(DtmFunctionsXml);
                foreach (DTMStandardFunction function in offlineFunctionsXml.StandardFunctions)
                {
                    if (function.FunctionID.Equals(functionId))
                    {
                        return function.Status.IsChecked;
                    }
                }
            }

            foreach (XmlNode node1 in functionElement.GetElementsByTagName("Description"))
            {
                if (node1.Attributes != null)
                {
                    bool result = Convert.ToBoolean(node1.Attributes[r.en(-1262262246)].Value);
                    return result;
                }
            }

            return false;
        }

        public override void OnFunctionChanged(string systemTag)
        {
            base.OnFunctionChanged(systemTag);

            // The function cache is cleared even below Syntax. Reloading with
            // GetDtmFunctions(false) and forwarding the event happen only from Syntax upward.
            ClearCachedFunctions();
            if (DtmState < DTMStateMachineEnum.Syntax)
            {
                return;
            }

            GetDtmFunctions(false);
            ForwardDtmFunctionChangedEvent(systemTag);
        }

        public override void OnChannelFunctionChanged(string systemTag, string infoString)
        {
            base.OnChannelFunctionChanged(systemTag, infoString);

            // A call with another DTM's system tag is only logged at Info. The event is still
            // forwarded with the tag as received, and the comparison ignores case.
            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var loggingMsg = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262262264),
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, loggingMsg);
            }

            ForwardDtmChannelFunctionChangedEvent(systemTag, infoString);
        }

        public override void OnErrorMessage(string systemTag, string errorMessage)
        {
            base.OnErrorMessage(systemTag, errorMessage);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var loggingMsg = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262262161),
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, loggingMsg);
            }

            ForwardDtmErrorEvent(systemTag, errorMessage);
        }

        public override void OnProgress(string systemTag, string statusInfo, short progressPercentage, bool enablePreemption)
        {
            base.OnProgress(systemTag, statusInfo, progressPercentage, enablePreemption);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var loggingMsg = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262262188),
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, loggingMsg);
            }

            ForwardDtmProgressEvent(systemTag, statusInfo, progressPercentage, enablePreemption);

            // Ends the busy state itself when the DTM reports 100 percent or more with preemption
            // disabled. Example: 100 with enablePreemption false clears busy; 100 with true keeps
            // it.
            if ((IsBusy) && (progressPercentage >= 100) && (!enablePreemption))
            {
                //In case the DTM does not send a last progress of 100
                //with Preeption set to false
                SetDtmBusyState(false);
            }
        }

        public override void OnPrint(string systemTag, string functionCall)
        {
            base.OnPrint(systemTag, functionCall);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var loggingMsg = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262262203),
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, loggingMsg);
            }

            // The print event forwards only the function id taken from the call. A null or empty
            // id is logged at Info and forwarded as it is.
            string functionId = ExtractFunctionIdFromFunctionCall(functionCall);
            if (string.IsNullOrEmpty(functionId))
            {
                LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMContainer063, functionCall);
            }

            ForwardDtmPrintEvent(systemTag, functionId);
        }

        public override void OnNavigation(string systemTag)
        {
            base.OnNavigation(systemTag);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var loggingMsg = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262266437),
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, loggingMsg);
            }

            ForwardDtmNavigationEvent(systemTag);
        }

        public override void OnAuditTrailEvent(string systemTag, string auditTrailData)
        {
            base.OnAuditTrailEvent(systemTag, auditTrailData);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var loggingMsg = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262266458),
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, loggingMsg);
            }

            // The raw audit data is forwarded first. It is then turned into typed notifications
            // for the event logging aspect.
            ForwardDtmAuditTrailEvent(systemTag, auditTrailData);
            CreateAndTransformAuditTrailEvent(auditTrailData);
        }

        public override bool OnEndTransaction(string systemTag)
        {
            // The base result is returned unchanged; the forwarding only adds the notification.
            bool ret = base.OnEndTransaction(systemTag);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var loggingMsg = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262266482),
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, loggingMsg);
            }

            ForwardDtmAuditTrailEndEvent(systemTag);
            return ret;
        }

        public override bool OnStartTransaction(string systemTag)
        {
            bool ret = base.OnStartTransaction(systemTag);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                var loggingMsg = string.Format(
                    RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    r.en(-1262266379),
                    DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, loggingMsg);
            }

            ForwardDtmAuditTrailStartEvent(systemTag);
            return ret;
        }

        public override void OnApplicationClosed(string systemTag)
        {
            base.OnApplicationClosed(systemTag);

            // When an application closes, the cached parameter XML is refreshed.
            UpdateCachedDtmParametersXml();
        }

        public override XmlDocument ValidateXmlData(string xmlDataString, out XmlNamespaceManager namespaceManager)
        {
            // All XML handled by this container is validated and parsed through Fdt1Validator.
            return Fdt1Validator.ValidateXmlDataDocument(xmlDataString, out namespaceManager);
        }
        #region methods

        /// <summary>
        /// Searches in three steps: OfflineFunction by functionId, then OnlineFunction by
        /// functionId, then any child of Functions whose transactionId matches. A null or empty
        /// functions XML yields null.
        /// </summary>
        protected override XmlElement ExtractFunctionFromFunctionsXml(string functionId)
        {
            string functionsXml = DtmFunctionsXml;
            if (string.IsNullOrEmpty(functionsXml))
            {
                return null;
            }

            var xmlDocument = ValidateXmlData(functionsXml, out var namespaceManager);
            namespaceManager.AddNamespace(@"fdt", r.en(-1262259569));
            namespaceManager.AddNamespace(@"df2", @"http://www.fdt-interface.org/DF2/fdtHelperTypes");
            namespaceManager.AddNamespace(@"fdtFunc", @"http://www.fdt-interface.org/FDT/fdtFunction");

            // get the function element
            var functionsXPath = string.Concat(@"fdtFunc:Functions/OfflineFunction[@functionId=", functionId, @"]");
            var functionElement = (XmlElement)xmlDocument.SelectSingleNode(functionsXPath, namespaceManager);

            // if we haven't found an OfflineFunction, we search for an online function
            if (functionElement != null)
            {
                return functionElement;
            }

            functionsXPath = string.Concat(@"fdtFunc:Functions/OnlineFunction[@functionId=", functionId, @"]");
            functionElement = (XmlElement)xmlDocument.SelectSingleNode(functionsXPath, namespaceManager);
            if (functionElement != null)
            {
                return functionElement;
            }

            // means, we got transaction id instead of function id according to v4.04.B003
            // extract the function id
            string match ;
            // A transaction id may carry a suffix after ';'. Only the text before the first ';' is
            // compared. Example: "abc;2" gives "abc".
            if (functionId.IndexOf(';') >= 0)
            {
                string[] values = functionId.Split(new[] { ';' }, 2);
                match = values[0];
            }
            else
            {
                match = functionId;
            }

            functionsXPath = @"fdtFunc:Functions/*";
            var nodeList = xmlDocument.SelectNodes(functionsXPath, namespaceManager);
            if (nodeList != null)
            {
                foreach (var node in nodeList)
                {
                    var functionElt = node as XmlElement;
                    if (functionElt == null)
                    {
                        continue;
                    }

                    // Elements without a transactionId are skipped. The attribute is lowercased
                    // and passed through Uri and MakeWellFormedUri, then compared with the
                    // lowercased match, so case differences do not matter.
                    string transactionIdAttribute = functionElt.GetAttribute(@"transactionId").ToLower();
                    if (string.IsNullOrEmpty(transactionIdAttribute))
                    {
                        continue;
                    }

                    transactionIdAttribute = new Uri(transactionIdAttribute).ToString();

                    try
                    {
                        string normalizedFdt3UriinAttribute = Fdt3DatatypeHelper.MakeWellFormedUri(transactionIdAttribute);

                        if (match.ToLower() == normalizedFdt3UriinAttribute)
                        {
                            return functionElt;
                        }
                    }
                    catch
                    {
                        //e.g.: await OnlineFunction is under assembly development which means no way to know the provided URI
                    }
                }
            }

            return null;
        }

        protected override void CloseAllOpenedUserInterfaces(bool forceAllClose, bool stopDtmUi)
        {
            // The UI state is taken before closing, so the start and end messages are logged only
            // when something was open. The base close runs in every case.
            bool hadOpenUI = HasOpenUserInterfaces;
            if (hadOpenUI)
            {
                LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer038);
            }

            base.CloseAllOpenedUserInterfaces(forceAllClose, stopDtmUi);

            if (!hadOpenUI)
            {
                return;
            }

            LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer039);
        }

        protected override void DisposeDtmRequest(bool releaseRequest)
        {
            try
            {
                if (DtmState != DTMStateMachineEnum.Uninitialized)
                {
                    // The state is set before the base call, so CanBeDisposed refuses and
                    // DisposeRequest returns early while the dispose runs. Uninitialized DTMs are
                    // skipped entirely.
                    DtmContainerState = DtmContainerState.DisposeCurrentlyActive;
                    base.DisposeDtmRequest(releaseRequest);

                    LogEvent(LogEventTypeEnum.Debug, DtmContainerResources.DTMContainer002);
                }
            }
            catch (Exception e)
            {
                // Going back to Running lets a later dispose request be made again after a
                // failure.
                DtmContainerState = DtmContainerState.Running;
                var e1 = DtmContainerResources.DTMContainer008 + r.en(-1262262125) + e.Message + r.en(-1262262140);
                throw RuntimeFrameException.GetCausalException(this, e1, e);
            }
        }

        /// <summary>
        /// Same state handling as DisposeDtmRequest, but the exception is rethrown unwrapped;
        /// RemoveAndDisposeDtm wraps it.
        /// </summary>
        protected override void DeleteAndDisposeDtmRequest(bool releaseRequest)
        {
            try
            {
                if (DtmState != DTMStateMachineEnum.Uninitialized)
                {
                    DtmContainerState = DtmContainerState.DisposeCurrentlyActive;
                    base.DeleteAndDisposeDtmRequest(releaseRequest);
                }
            }
            catch (Exception)
            {
                DtmContainerState = DtmContainerState.Running;
                throw;
            }
        }

        protected override void OnActiveProtocolsChanged(IReadOnlyCollection<BusProtocol> activeProtocols)
        {
            // The new collection is not inspected; any change of the active protocols raises a DTM
            // data changed event.
            RaiseDtmDataChangedEvent();
        }

        protected override void FinalDispose()
        {
            try
            {
                // Runs only while a dispose is active, so after a successful run, when the state
                // is Disposed, further calls return at once.
                if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
                {
                    return;
                }

                // Blocks nested calls made during the manager notification or base.FinalDispose.
                // The flag is cleared in finally, so it guards only the duration of one call.
                if (_isFinalDisposed)
                {
                    return;
                }

                _isFinalDisposed = true;

                //Disconnect containerManager
                if (_dtmContainerManagerFdt1 != null)
                {
                    // The manager is told before the base dispose runs.
                    _dtmContainerManagerFdt1.OnDtmContainerDisposed(this);
                }

                base.FinalDispose();
                DtmContainerState = DtmContainerState.Disposed;
            }
            finally
            {
                _isFinalDisposed = false;
            }
        }

        private void CreateAndTransformAuditTrailEvent(string guiNotificationData)
        {
            // If no one is interested in events, don't waste time creating them
            if (base.EventLoggingAspect != null)
            {
                var transformer = new AuditTrailTransformer(this, DtmId);
                FdtList<AuditTrailNotification> auditTrailNotifications = null;

                try
                {
                    auditTrailNotifications = transformer.Transform(guiNotificationData);
                }
                catch (Exception exc)
                {
                    // A transform failure is logged only at Debug, and no audit notification is
                    // sent in that case.
                    string msg = string.Format(r.en(-1262266432), exc.Message);
                    LogEvent(LogEventTypeEnum.Debug, msg);
                }

                if (auditTrailNotifications != null)
                {
                    // DtmId is turned into a Guid for the event, so it must be a string that
                    // GuidConverter accepts.
                    var auditTrailArgs = new Callbacks.AuditTrailEvent(
                        GuidConverter.StringToGuid(DtmId),
                        auditTrailNotifications,
                        string.Empty,
                        false);
                    base.EventLoggingAspect.NotifyAuditTrail(auditTrailArgs);
                }
            }
        }

        private void ForwardDtmFunctionChangedEvent(string systemTag)
        {
            // Each forwarder passes this container as the sender, so listeners know which
            // container raised the event.
            _dtmContainerEvents.OnDtmFunctionChanged(this, systemTag);
        }

        private void ForwardDtmChannelFunctionChangedEvent(string systemTag, string infoString)
        {
            _dtmContainerEvents.OnDtmChannelFunctionChanged(this, systemTag, infoString);
        }

        private void ForwardDtmErrorEvent(string systemTag, string errorMessage)
        {
            _dtmContainerEvents.OnDtmError(this, systemTag, errorMessage);
        }

        private void ForwardDtmProgressEvent(string systemTag, string statusInfo, short progressPercentage, bool enablePreemption)
        {
            // The events interface takes the percentage before the status text; the arguments are
            // reordered here on purpose.
            _dtmContainerEvents.OnDtmProgress(this, systemTag, progressPercentage, statusInfo, enablePreemption);
        }

        private void ForwardDtmPrintEvent(string systemTag, string printData)
        {
            _dtmContainerEvents.OnDtmPrint(this, systemTag, printData);
        }

        private void ForwardDtmNavigationEvent(string systemTag)
        {
            _dtmContainerEvents.OnDtmNavigation(this, systemTag);
        }

        private void ForwardDtmAuditTrailStartEvent(string systemTag)
        {
            _dtmContainerEvents.OnDtmAuditTrailStart(this, systemTag);
        }

        private void ForwardDtmAuditTrailEvent(string systemTag, string guiNotificationData)
        {
            _dtmContainerEvents.OnDtmAuditTrail(this, systemTag, guiNotificationData);
        }

        private void ForwardDtmAuditTrailEndEvent(string systemTag)
        {
            _dtmContainerEvents.OnDtmAuditTrailEnd(this, systemTag);
        }

        public void CheckAndFinalizeContainer()
        {
            // A single-threaded DTM has no process of its own to check, so nothing happens.
            if (DtmThreadingModel == DTMThreadingModelEnum.SingleThreadedModel)
            {
                //In single threaded mode container has no owned process
                return;
            }

            // Controller and process are read from one snapshot of _dtmProcess before the try, so
            // the error path acts on the same process that was checked.
            IFdt1SurrogateController surrogateController = _dtmProcess?.SurrogateController;
            System.Diagnostics.Process surrogateProcess = _dtmProcess?.SurrogateProcess;

            if (surrogateController == null)
            {
                return;
            }

            try
            {
                // When the controller reports the DTM released, FinalDispose runs. It has an
                // effect only while the state is DisposeCurrentlyActive.
                if (surrogateController.CheckDtmReleased(Fdt1Dtm))
                {
                    //DTM is released, the process is finished, and the container can be finalized
                    LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMContainerBase012a);
                    FinalDispose();
                }
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.Error, string.Format(r.en(-1262266507), e.GetType().Name, e.Message));

                // After a failed check, a surrogate still running is killed. In the
                // MultiThreadedSTAModel this happens on any exception; in other models it is
                // skipped for InvalidComObjectException.
                if (surrogateProcess != null && !surrogateProcess.HasExited)
                {
                    if (DtmThreadingModel == DTMThreadingModelEnum.MultiThreadedSTAModel)
                    {
                        surrogateProcess.Kill();
                    }
                    else if (!(e is System.Runtime.InteropServices.InvalidComObjectException))
                    {
                        //InvalidCOMObjectException comes from termination of surrogate, should not happen here because it is checked erlier in the code
                        surrogateProcess.Kill();
                    }
                }

                // The manager is told that the container is gone on every failure, whether or not
                // the process was killed.
                _dtmContainerManagerFdt1?.OnDtmContainerDisposed(this);
            }
        }
        #endregion methods
    }
}
