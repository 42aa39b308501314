/*
 * Adapts one FDT 2.0 DTM entry of the project's DTM list to the runtime's list-item interfaces. It
 * forwards lifecycle, state, address and child-change requests to the DTM container that the
 * shared container manager holds for this item's SystemTag. Container holders from the manager are
 * disposable and are mostly released by using blocks; CreateInteropDtm instead hands its holder to
 * the caller. Bus addresses are read per required protocol from DtmData and reduced to a single
 * string for display and export. Export writes type info, address and, optionally, the persistent
 * instance data; import merges that data back under a lock and a transaction, saves engineering
 * data and then either creates the container or marks the item as imported but not started.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IdentInfo;
using Fdt.Dtm.IdentInfo.Manifest;
using Fdt.Dtm.Network;
using Fdt.ErrorInfo;
using Fdt.Frame.ImportExport;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Resources;
using Fdt.Deployment.Serialization;

namespace MelmeNix.Runtime.Fdt2Runtime.Project
{
    /// <summary>
    /// Implementation of the FDT 2.0 IDTMListItem interface.
    /// </summary>
    internal class Fdt2ListItem : DtmListItemBase, IDtmListItemInterop, IFdt2DTMListItem, IDTMListItem
    {
        /// <summary>
        /// Shared manager for the live DTM containers; lookups here use this item's SystemTag,
        /// while the creation calls take DtmData.
        /// </summary>
        private readonly Fdt2DtmContainerManager _containerManager;

        public Fdt2ListItem(BaseAspects baseAspects, Fdt2DtmContainerManager containerManager, DtmList dtmList, IDtmData dtmData, TypeInfoProvider typeInfoProvider)
            : base(baseAspects, dtmList, dtmData, typeInfoProvider)
        {
            _containerManager = containerManager;
        }

        /// <summary>
        /// Computed afresh on every access: one AddressInfo per required protocol of the device
        /// type for which DtmData returns an address with a non-null address list. Protocols
        /// without one are skipped, so the array can be shorter than RequiredProtocols or empty.
        /// ExportDtm reads this property several times, so each read repeats the lookup.
        /// </summary>
        public AddressInfo[] AddressInfos
        {
            get
            {
                var addressInfoList = new List<AddressInfo>();
                try
                {
                    foreach (var requestedProtocol in DtmData.DeviceTypeInfo.RequiredProtocols)
                    {
                        var deviceAddress = DtmData.GetFdt2BusAddress(requestedProtocol.ProtocolId);
                        if (deviceAddress!=null && deviceAddress.DeviceAddresses!=null)
                            addressInfoList.Add(deviceAddress);
                    }
                }
                catch (Exception)
                {
                    // The caught exception is dropped; callers see only this not-supported
                    // exception with the DTM id. GetDeviceAddressAsString catches it and falls
                    // back to "-", while GetCustomBusAddress and ExportDtm let it propagate.
                    throw new DTMFunctionNotSupportedException(null, this.DTMID, RuntimeFrameResources.DtmFunctionNotSupportedExceptionCannotRequestDeviceAddress);
                }

                return addressInfoList.ToArray();
            }
        }

        /// <summary>
        /// Starts as destroyed and is overwritten only inside the callback, so if the manager does
        /// not run the callback (for example, when no container is loaded), destroyed is returned.
        /// </summary>
        public override DTMStateEnum DTMState
        {
            get
            {
                var actualState = DTMStateEnum.destroyed;
                _containerManager.TryGetDtmAndExecute(
                    this.SystemTag,
                    container =>
                        {
                            actualState = container.DTMState;
                        },
                    null
                    );

                return actualState;
            }
        }

        /// <summary>
        /// Maps the container's FDT 2.0 lifecycle state onto DTMStateMachineEnum. States before
        /// creation, or during and after release, count as destroyed; Created through Running count
        /// as running. In the communication states, the container's online sub-state decides the
        /// result.
        /// </summary>
        public override DTMStateMachineEnum FdtDtmState
        {
            get
            {
                // The holder is disposed when the block ends, so the container is only read here
                // and not kept.
                using (var loadedDtm = _containerManager.TryGetDtmContainer(this.SystemTag))
                {
                    if (loadedDtm != null)
                    {
                        var dtmContainer = (Fdt2DtmContainer) loadedDtm.DtmContainer;
                        switch (dtmContainer.Fdt2DtmState)
                        {
                            case Fdt2DtmState.Initial:
                            case Fdt2DtmState.Releasing:
                            case Fdt2DtmState.Released:
                            case Fdt2DtmState.Final:
                                return DTMStateMachineEnum.destroyed;
                            case Fdt2DtmState.Created:
                            case Fdt2DtmState.Initialized:
                            case Fdt2DtmState.Configuring:
                            case Fdt2DtmState.Running:
                                return DTMStateMachineEnum.running;
                            case Fdt2DtmState.CommunicationAllowed:
                            case Fdt2DtmState.StoppingCommunication:
                                // Example: a container in CommunicationAllowed whose online state
                                // is Connecting or Disconnecting reports goingOnline, Connected
                                // reports online, and Positioning reports goingOffline.
                                switch (dtmContainer.OnlineState)
                                {
                                    case OnlineState.CommunicationSet:
                                    case OnlineState.Assigning:
                                    case OnlineState.Stopping:
                                        return DTMStateMachineEnum.communicationSet;
                                    case OnlineState.Connecting:
                                    case OnlineState.Disconnecting:
                                        return DTMStateMachineEnum.goingOnline;
                                    case OnlineState.Connected:
                                        return DTMStateMachineEnum.online;
                                    case OnlineState.Positioning:
                                        return DTMStateMachineEnum.goingOffline;
                                }
                                // An online state not listed above breaks out and falls through to
                                // notExisting, as does any lifecycle state the outer switch does
                                // not cover.
                                break;
                        }
                    }
                }

                // Reached when no container is loaded or when the state combination has no
                // mapping.
                return DTMStateMachineEnum.notExisting;
            }
        }

        public override Icon DeviceIcon
        {
            get
            {
                var typeInfo = DtmData.DeviceTypeInfo;
                return typeInfo.DeviceIcon;
            }
        }

        /// <summary>
        /// Starts a new container from DtmData with false as the second argument (OpenDTM with
        /// initNew passes true). It then resets the stored bus address and persists it. The holder
        /// is released when the block ends.
        /// </summary>
        public void StartNewDtm()
        {
            using (var newDtm = _containerManager.StartNewDtm(DtmData, false))
            {
                // The one-element array makes the fallback in GetDeviceAddressAsString read
                // element 0 instead of returning "-".
                this.DtmData.DeviceBusAddress = new BusAddress[] { new BusAddress(string.Empty, string.Empty),};
                this.SaveEngineeringData();
            }
        }

        /// <summary>
        /// Returns false when no container is loaded; otherwise it blocks on the container's
        /// WaitForStarted(false) and returns that result.
        /// </summary>
        public bool WaitForRunningState()
        {
            using (var loadedDtm = _containerManager.TryGetDtmContainer(this.SystemTag))
            {
                return (loadedDtm != null) && loadedDtm.DtmContainer.WaitForStarted(false);
            }
        }

        /// <summary>
        /// The proxy is initialised with the container, the DTM list and its topology. The holder
        /// is disposed on return, but the proxy keeps the container reference that was passed to
        /// Init.
        /// </summary>
        public override IDTMProxy OpenDTM()
        {
            using(var dtmContainer = _containerManager.LoadDtm(this.SystemTag))
            {
                var dtmProxy = new Fdt2DtmProxy(this);
                dtmProxy.Init((Fdt2DtmContainer) dtmContainer.DtmContainer, this.DtmList, this.DtmList.Topology);

                return dtmProxy;
            }
        }

        /// <summary>
        /// Any dtmState other than configured throws. With initNew, the persistent instance data is
        /// cleared and a new container is started with true, wrapped in its own proxy. Without
        /// initNew, the call falls through to the parameterless OpenDTM.
        /// </summary>
        public override IDTMProxy OpenDTM(FDTVersion fdtVersion, DTMStateMachineEnum dtmState, bool initNew)
        {
            if(dtmState != DTMStateMachineEnum.configured)
                throw new NotImplementedException("Only the running state is supported at present.");

            if (initNew)
            {
                // Clearing instance data and FormatId first means the new DTM is started from an
                // empty dataset rather than the stored one.
                this.InitializeDtmData(this.DtmData);
                using (var newDtm = _containerManager.StartNewDtm(DtmData, true))
                {
                    var newDtmProxy = new Fdt2DtmProxy(this);
                    newDtmProxy.Init((Fdt2DtmContainer)newDtm.DtmContainer, DtmList, DtmList.Topology);
                    return newDtmProxy;
                }
            }

            return OpenDTM();
        }

        /// <summary>
        /// Returns "-" when nothing is found. The checks run in order: no protocol addresses falls
        /// back to the first stored DeviceBusAddress; Guid.Empty takes the first address of the
        /// first protocol; a single protocol with exactly one address returns it for any
        /// protocolId; otherwise the first address of the matching protocol is returned. Example:
        /// protocols A and B each have addresses and protocolId is B, so B's first address is
        /// returned.
        /// </summary>
        public override string GetDeviceAddressAsString(Guid protocolId)
        {
            try
            {
                var addressInfo = AddressInfos;
                if (addressInfo.Length == 0)
                {
                    var busAddress = DtmData.DeviceBusAddress;
                    if (busAddress == null || busAddress.Length == 0)
                        return "-";
                    else
                        return busAddress[0].BusAddressString;
                }

                // Guid.Empty is treated as "no protocol preference".
                if (protocolId.CompareTo(Guid.Empty) == 0)
                {
                    if (addressInfo.Length >= 1 && addressInfo[0].DeviceAddresses.Count >= 1)
                        return addressInfo[0].DeviceAddresses[0].Address;
                    return "-";
                }

                // With one protocol holding one address, the protocolId is not compared at all.
                if (addressInfo.Length == 1 && addressInfo[0].DeviceAddresses.Count == 1)
                {
                    return addressInfo[0].DeviceAddresses[0].Address; 
                }

                foreach (var protocol in addressInfo)
                {
                    var protocolAddressId = protocol.ProtocolId;
                    if (protocolAddressId.CompareTo(protocolId) == 0)
                    {
                        if (protocol.DeviceAddresses.Count != 0)
                            return protocol.DeviceAddresses[0].Address;
                    }
                }

            }
            catch (DTMFunctionNotSupportedException)
            {
            }

            // Reached when no protocol matched, the match had no addresses, or AddressInfos threw
            // DTMFunctionNotSupportedException; other exceptions propagate.
            return "-";
        }

        /// <summary>
        /// Returns null when the protocol has no address info, its address list is empty, no
        /// provider resolves, or the provider does not support the protocol.
        /// </summary>
        public override ICustomBusAddress GetCustomBusAddress(Guid protocolId)
        {
            var addressInfo = AddressInfos.FirstOrDefault(i => i.ProtocolId == protocolId);
            if (addressInfo == null || addressInfo.DeviceAddresses.Count == 0)
                return null;

            var addressProvider = IocContainer.Resolve<ICustomBusAddressProvider>();
            if (addressProvider == null || !addressProvider.IsProtocolSupported(protocolId))
                return null;
 
            //Only the first device address is supported
            return addressProvider.GetBusAddressForFdt2(protocolId, addressInfo.DeviceAddresses[0]);
        }

        public override void RemoveAndDisposeDtm(bool force)
        {
            try
            {
                // This holder is not in a using block. The container reference is taken from it
                // first, so the container can still receive DisposeRequest after the holder is
                // disposed.
                var loadedDtm = _containerManager.TryGetDtmContainer(this.SystemTag);
                if (loadedDtm != null)
                {
                    var dtmContainer = (Fdt2DtmContainer) loadedDtm.DtmContainer;

                    //Release the DTM container instance
                    loadedDtm.Dispose();

                    //Dispose the referenced Fdt2DtmContainer instance (DisposeRequest)
                    dtmContainer.DisposeRequest(force);
                }
            }
            catch (Exception)
            {
                // With force, failures in lookup or disposal are swallowed so the base cleanup
                // still runs. Without force they propagate and base.RemoveAndDisposeDtm is not
                // reached.
                if (!force)
                    throw;
            }

            //Perform the internal disposing
            base.RemoveAndDisposeDtm(force);
        }

        /// <summary>
        /// Creates a complex DTM instance (DTM and if required block instances) supporting the FDT 1.2 interface.
        /// </summary>
        /// <param name="channelProtocolIds"></param>
        /// <returns></returns>
        public DtmContainerHolder CreateInteropDtm(
            IEnumerable<Guid> channelProtocolIds
            )
        {
            // On success the caller receives the holder and owns its disposal. If CreateInteropDtm
            // throws, the holder is disposed here before rethrowing so it is not left open.
            DtmContainerHolder dtmContainerHolder = this._containerManager.LoadDtm(this.SystemTag);

            try
            {
                ((Fdt2DtmContainer) dtmContainerHolder.DtmContainer).CreateInteropDtm(channelProtocolIds);
            }
            catch (Exception)
            {
                dtmContainerHolder.Dispose();
                throw;
            }

            return dtmContainerHolder;
        }

        internal override void ShutdownDtm(bool forced)
        {
        }

        /// <summary>
        /// This and the child-change handlers below relay the notification, with the child's system
        /// tag, to this item's own container through LoadDtmAndExecute. Only the address variant
        /// passes an extra true to the container.
        /// </summary>
        internal override void OnAddressInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses)
        {
            this._containerManager.LoadDtmAndExecute(
                this.SystemTag,
                container => container.OnChildAddressInfoChanged(childDtmSystemTag, protocolId, changedDeviceAddresses, true)
                );
        }

        internal override void OnNetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            this._containerManager.LoadDtmAndExecute(
                this.SystemTag,
                container => container.OnChildNetworkDataInfoChanged(childDtmSystemTag, protocolId, changedNetworkDataItems)
                );
        }

        internal override void OnInstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            this._containerManager.LoadDtmAndExecute(
                this.SystemTag,
                container => container.OnChildInstanceDataInfoChanged(childDtmSystemTag, changedAccessbileData)
                );
        }
        internal override void OnInstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            this._containerManager.LoadDtmAndExecute(
                this.SystemTag,
                container => container.OnChildInstanceDataValueChanged(childDtmSystemTag, changedAccessbileData)
                );
        }
        internal override void OnDeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            this._containerManager.LoadDtmAndExecute(
                this.SystemTag,
                container => container.OnChildDeviceDataInfoChanged(childDtmSystemTag, changedAccessbileData)
                );
        }

        internal override void OnProcessDataInfoChanged(Guid childSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos)
        {
            this._containerManager.LoadDtmAndExecute(
                this.SystemTag,
                container => container.OnChildProcessDataInfoChanged(childSystemTag, protocolId, changedIOSignalInfos)
                );
        }

        /// <summary>
        /// Reduces the addresses to one string. One protocol with one address uses that address,
        /// and one protocol with several addresses gives a marker resource. With several protocols,
        /// only those with addresses are kept and the same rule applies; several addressed
        /// protocols give a different marker. In every other case the string stays empty. Example:
        /// protocol A has no addresses and B has one address "5", so "5" is exported.
        /// </summary>
        internal override DtmNode ExportDtm(bool withDtmData, ExportBehavior behavior)
        {
            var address = string.Empty;

            // Each AddressInfos read queries DtmData again; a DTMFunctionNotSupportedException
            // from it is not caught here and aborts the export.
            if (AddressInfos != null && AddressInfos.Length == 1 && AddressInfos[0].DeviceAddresses != null && AddressInfos[0].DeviceAddresses.Count == 1)
            {
                address = AddressInfos[0].DeviceAddresses[0].Address;
            }
            else if (AddressInfos != null && AddressInfos.Length == 1 && AddressInfos[0].DeviceAddresses != null && AddressInfos[0].DeviceAddresses.Count > 1)
            {
                //This should never happen since TopologyNodeDtm.ExportDtm checks this and sets the exportable flag to false.
                address = RuntimeFrameResources.ExportMultipleDeviceAddressesDetected;
            }
            else if (AddressInfos != null && AddressInfos.Length > 1)
            {
                //Several protocols are used for addressing. If only one protocol has a device address, assume that as the address
                //of the node.
                var resultAddressInfo = new FdtList<AddressInfo>();
                // Filters out protocols whose address list is null or empty before the one/many
                // decision.
                foreach (var addressInfo in AddressInfos)
                {
                    if (addressInfo.DeviceAddresses != null && addressInfo.DeviceAddresses.Count > 0)
                        resultAddressInfo.Add(addressInfo);
                }

                if (resultAddressInfo.Count == 1 && resultAddressInfo[0].DeviceAddresses != null && resultAddressInfo[0].DeviceAddresses.Count == 1)
                {
                    address = resultAddressInfo[0].DeviceAddresses[0].Address;
                }
                else if (resultAddressInfo.Count == 1 && resultAddressInfo[0].DeviceAddresses != null && resultAddressInfo[0].DeviceAddresses.Count > 1)
                {
                    address = RuntimeFrameResources.ExportMultipleDeviceAddressesDetected;
                }
                else if (resultAddressInfo.Count > 1)
                {
                    address = RuntimeFrameResources.ExportMultipleAddressInfoDetected;
                }
            }

            // DtmSystemTag is parsed from DTMID with new Guid, so DTMID must be a valid Guid
            // string or the export throws. Instance data is included only when withDtmData is
            // true.
            return new Fdt2DtmNode()
                   {
                       ChannelNodes = GetCommunicationChannelNodes(withDtmData),
                       DtmInfo = GetDtmInfo(),
                       ImportExportDataset = withDtmData? GetImportExportDataset() : null,
                       DtmSystemGuiLabel = this.TAG,
                       DtmSystemTag = new Guid(DTMID),
                       ActiveType = ((Fdt2TypeInfoProvider)this.DTMTypeInfo).Fdt2TypeInfo,
                       Address = address,
                   };
        }

        /// <summary>
        /// Restores a node written by ExportDtm. When data is requested and present, the instance
        /// data is merged into PersistentData and saved, and the container is created from it
        /// unless NotStartDtm is set. Without data, a fresh DTM is started unless NotStartDtm is
        /// set.
        /// </summary>
        internal override void ImportDtm(
            ImportOverallArguments overallArguments,
            DtmNode dtmNode,
            Dictionary<TopologyNode, TopologyNode> childIdMapping)
        {
            var fdt2DtmNode = (Fdt2DtmNode)dtmNode;
            this.DtmData.XmlParameterTag = fdt2DtmNode.DtmSystemGuiLabel;
            var address = fdt2DtmNode.Address;

            // The exported address is stored as is, including an empty string or one of the marker
            // resources written by ExportDtm.
            this.DtmData.DeviceBusAddress = new BusAddress[] { new BusAddress(string.Empty, address) };

            ImportBehavior behavior = overallArguments.Behavior;

            if (overallArguments.WithDtmData && fdt2DtmNode.ImportExportDataset != null && fdt2DtmNode.ImportExportDataset.InstanceData != null)
            {
                UserInformation userInfo;
                this.DtmData.Lock(out userInfo);
                try
                {
                    var sourceDataset = fdt2DtmNode.ImportExportDataset;
                    var targetDataset = this.DtmData.PersistentData;
                    // Changes are committed only if every subset is written. Any exception rolls
                    // the transaction back and rethrows, and the finally below still releases the
                    // DtmData lock.
                    targetDataset.StartTransaction();
                    try
                    {
                        targetDataset.FormatId = sourceDataset.FormatId;

                        var targetDS = (DataSubsetDictionary)targetDataset.InstanceData;
                        // OnDatasetLocked(true) and OnDatasetLocked(false) bracket the writes,
                        // both on the dictionary and on each subset.
                        targetDS.OnDatasetLocked(true);

                        foreach (var sourceDS in sourceDataset.InstanceData)
                        {
                            DataSubset targetDSub;
                            // Existing keys are overwritten in place and new keys are added.
                            // Subsets that exist only in the target dataset are kept, so this is a
                            // merge rather than a replacement.
                            if (targetDS.ContainsKey(sourceDS.Key))
                            {
                                targetDSub = (DataSubset)targetDS[sourceDS.Key];
                                targetDSub.OnDatasetLocked(true);
                                targetDSub.WriteData(sourceDS.Data);
                            }
                            else
                            {
                                targetDSub = (DataSubset)targetDS.Add(sourceDS.Key, sourceDS.Data);
                                targetDSub.OnDatasetLocked(true);
                            }

                            // The descriptor is copied in both branches, after the data has been
                            // written or added.
                            targetDSub.Descriptor = sourceDS.Descriptor;
                            targetDSub.OnDatasetLocked(false);
                        }

                        targetDS.OnDatasetLocked(false);
                    }
                    catch (Exception)
                    {
                        targetDataset.CloseTransaction(commitChanges: false);
                        throw;
                    }

                    targetDataset.CloseTransaction(commitChanges: true);

                    // The child id mapping is stored on DtmData only when the DTM is not started
                    // now; otherwise it is passed directly to CreateDtmFromImportData below.
                    if (behavior.NotStartDtm)
                    {
                        this.DtmData.ChildIdMapping = childIdMapping;
                    }
                }
                finally
                {
                    this.DtmData.Unlock();
                }
                // Persisted after the lock is released and before any container is created, so the
                // imported data is saved even if container creation fails.
                this.SaveEngineeringData();

                if(!behavior.NotStartDtm)
                {
                    try
                    {
                        // The holder is disposed immediately; the call is made only for its effect
                        // of creating the container from the imported data.
                        using (var dtmContainer = this._containerManager.CreateDtmFromImportData(
                            this.DtmData,
                            childIdMapping))
                        {
                        }
                    }
                    catch (DTMNotInstalledException)
                    {
                        // A missing DTM installation is tolerated when SucceedEvenDtmNotInstalled
                        // is set; the saved data stays in place.
                        if (!behavior.SucceedEvenDtmNotInstalled)
                            throw;
                    }
                }
                else
                {
                    this.DtmData.ImportedButNotStarted = true;
                }
            }
            else
            {
                // StartNewDtm replaces the bus address stored above with its own single empty
                // entry before saving.
                if (!behavior.NotStartDtm)
                {
                    StartNewDtm();
                }
            }
        }

        /// <summary>
        /// Re-initialises the stored device type info from the given provider and persists it; this
        /// method itself does not touch a loaded container.
        /// </summary>
        internal void ReplaceByNewDeviceType(Fdt2TypeInfoProvider typeInfo)
        {
            this.DtmData.InitalizeDeviceTypeInfo(typeInfo);
            this.SaveEngineeringData();
        }

        /// <summary>
        /// React to data changes in the RecordedData of the DTM (is called by DtmData)
        /// </summary>
        /// <param name="sender">object which performed the change (may be null)</param>
        /// <param name="userInfo">userInfo of the modification</param>
        /// <param name="changedData">name of changed dataSubset</param>
        /// <param name="changeInfo">additional info on what has been changed (may be null)</param>
        protected override void OnDtmDataRecordChanged(object sender, UserInformation userInfo, string changedData, string changeInfo)
        {
            //no action required since FDT 2.0 has no recording facility.
        }

        /// <summary>
        /// React to data changes in the PersistentData of the DTM (is called by DtmData)
        /// </summary>
        /// <param name="sender">object which performed the change (may be null)</param>
        /// <param name="parameter">parameter of the Fdt 2.0 container which has been changed</param>
        protected override void OnDtmDataDataChanged(object sender, string parameter)
        {
            // Raises the list-level parameter-changed event for this DTM; sender and parameter are
            // not passed on.
            this.DtmList.Events.OnDtmParameterChanged(this.DtmList, this.DTMID);
        }

        /// <summary>
        /// Helper method building the importexport-MetaData of the DTM.
        /// </summary>
        /// <returns></returns>
        private ImportExportDataset GetImportExportDataset()
        {
            // Each instance data subset is copied with its key, the data returned by ReadData and
            // its descriptor. BulkData is built from a list that nothing is added to.
            var dataset = this.DtmData.PersistentData;

            var bulkData = new FdtList<ImportExportDataSubset>();
            var instanceData = new FdtList<ImportExportDataSubset>();
            instanceData.AddRange(
                dataset.InstanceData.Select(
                    item => new ImportExportDataSubset(item.Value.Key, item.Value.ReadData())
                                {
                                    Descriptor = item.Value.Descriptor
                                }));

            var metaData = new ImportExportDataset(
                formatId: dataset.FormatId,
                instanceData: FdtDatatypeHelper.GetValidList(instanceData))
                           {
                               BulkData = FdtDatatypeHelper.GetValidList(bulkData),
                           };

            return metaData;
        }

        /// <summary>
        /// Helper method building the DtmInfo for the Export of the dtm
        /// </summary>
        /// <returns></returns>
        private DtmInfo GetDtmInfo()
        {
            // Looks up the catalog entry for this item's FDT 2.0 type info and returns a clone of
            // its DtmInfo, so the export does not hand out the catalog's instance. The catalog
            // proxy is disposed afterwards.
            using (CatalogProxy catalog = this.DtmList.GetCatalogProxy())
            {
                DTMCatalogData.DeviceTypeInfoEntry deviceTypeInfo =
	                catalog.GetDeviceTypeInfoEntry(((Fdt2TypeInfoProvider)DtmData.DeviceTypeInfo).Fdt2TypeInfo);
                return deviceTypeInfo.DTM.DtmInfo.Clone();
            }
        }

        /// <summary>
        /// Does nothing when dtmData or its PersistentData is null. Otherwise it clears all
        /// instance data and resets FormatId to Guid.Empty in one committed transaction.
        /// </summary>
        private void InitializeDtmData(IDtmData dtmData)
        {
            if (dtmData==null || dtmData.PersistentData==null)
                return;
            dtmData.PersistentData.StartTransaction();
            dtmData.PersistentData.InstanceData.Clear();
            dtmData.PersistentData.FormatId = Guid.Empty;
            dtmData.PersistentData.CloseTransaction(commitChanges: true);
        }
    }
}
