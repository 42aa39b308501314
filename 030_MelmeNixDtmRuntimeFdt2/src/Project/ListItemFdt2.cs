/*
 * Represents one FDT 2 device entry in the DTM list. It holds the entry's FDT 2 data and a
 * container manager, and reaches the running DTM only through that manager, keyed by the entry's
 * system tag. Bus addresses are read per required protocol from the FDT 2 data, and that address
 * list feeds both the custom bus address lookup and export. Import writes an exported dataset into
 * the persistent data under a lock and a transaction, saves engineering data, and then either
 * creates the DTM from that data or marks it as imported but not started. Export builds the
 * reverse node from the address, the catalog info and, if asked, the instance data.
 */
using Fdt.Dtm.Network;
using MelmeNix.DtmInterop.FdtAdapter;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt2.Frame;
using MelmeNix.DtmRuntime.Fdt2.Frame.ImportExport;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace MelmeNix.DtmRuntime.Fdt2.Project {
    internal class ListItemFdt2 : DtmListItemBase, ILoggingAspectProvider, IDtmRuntimeListItem, MelmeNix.Runtime.IDTMListItem, IDtmRuntimeListItemFdt2, MelmeNix.Runtime.IFdt2DTMListItem {
        private readonly IDtmContainerManagerFdt2 dtmContainerManager;
        private readonly IDtmDataFdt2 dtmDataFdt2;

        public ListItemFdt2(IBaseAspects baseAspects, IDtmContainerManagerFdt2 managerFdt2, IDtmRuntimeDtmList dtmList, IDtmData dtmData, ITypeInfoProvider typeInfo)
            : base(baseAspects, dtmList, dtmData, typeInfo) {
            // When the data does not implement the FDT 2 interface, construction fails with
            // ArgumentException, so no other member needs a null check on dtmDataFdt2.
            this.dtmDataFdt2 = dtmData as IDtmDataFdt2 ?? throw new ArgumentException("The DTM data does not support FDT 2.", nameof(dtmData));
            this.dtmContainerManager = managerFdt2;
        }

        public AddressInfo[] AddressInfos {
            get {
                // A new list is built on each read. A protocol appears only when both its FDT 2
                // bus address and that address's device list are non-null, so the result can be
                // empty or shorter than the required protocol list.
                List<AddressInfo> addressInfos = new List<AddressInfo>();
                try {
                    foreach (MelmeNix.Runtime.BusProtocol protocol in base.DtmData.DeviceTypeInfo.RequiredProtocols) {
                        AddressInfo fdt2BusAddress = dtmDataFdt2.GetFdt2BusAddress(protocol.ProtocolId);
                        if (fdt2BusAddress != null && fdt2BusAddress.DeviceAddresses != null) {
                            addressInfos.Add(fdt2BusAddress);
                        }
                    }
                } catch (Exception) {
                    // Any failure while reading the protocols or addresses is replaced by a
                    // function-not-supported exception for this DTM ID, and the original exception
                    // is not attached.
                    throw new MelmeNix.Runtime.Exceptions.DTMFunctionNotSupportedException((ILoggingAspectProvider)null, base.DTMID, DtmRuntimeFdt2Resources.DtmFunctionNotSupportedExceptionCannotRequestDeviceAddress);
                }
                return addressInfos.ToArray();
            }
        }

        public ITypeInfoProviderFdt2 TypeInfoProviderFdt2 => (ITypeInfoProviderFdt2)base.DTMTypeInfo;

        public MelmeNix.Runtime.DTMStateEnum DTMState {
            get {
                MelmeNix.Runtime.DTMStateEnum state = default(MelmeNix.Runtime.DTMStateEnum);

                // The lambda runs only when the manager finds a DTM for the system tag; otherwise
                // the default enum value is returned.
                dtmContainerManager.TryGetDtmAndExecute(
                    base.SystemTag,
                    dtm => state = dtm.DTMState,
                    null
                    );

                return state;
            }
        }

        public Icon DeviceIcon => base.DtmData.DeviceTypeInfo.DeviceIcon;

        public void StartNewDtm() {
            // The container returned by StartNewDtm is disposed right after the engineering data
            // is saved, and doRunSda is passed as false.
            using (dtmContainerManager.StartNewDtm(base.DtmData, doRunSda: false)) {
                base.SaveEngineeringData();
            }
        }

        public bool WaitForRunningState() {
            using (DtmContainerHolder dtmContainerHolder = ((IDtmContainerManagerBase)dtmContainerManager).TryGetDtmContainer(base.SystemTag)) {
                // With no container for the system tag, this returns false at once instead of
                // waiting.
                if (dtmContainerHolder == null) {
                    return false;
                }

                return dtmContainerHolder.DtmContainer.WaitForStarted(false);
            }
        }

        public IStaticFunction2ProxyFdt2 OpenStaticFunction(Fdt.FdtList<NetworkDataItem> adaptedEntryList) {
            return new StaticFunction2ProxyFdt2(this, this, adaptedEntryList);
        }

        public override IDTMProxy OpenDTM() {
            using (DtmContainerHolder holder = ((IDtmContainerManagerBase)dtmContainerManager).LoadDtm(base.SystemTag)) {
                DtmProxyFdt2 dtmProxyFdt2 = new DtmProxyFdt2(this);
                // The proxy is initialized with the container, the list and its topology while the
                // holder is still open; the holder is disposed when the method returns.
                dtmProxyFdt2.Init((IDtmContainerFdt2)holder.DtmContainer, base.DtmList, base.DtmList.Topology);
                return dtmProxyFdt2;
            }
        }

        public ICustomBusAddress GetCustomBusAddress(Guid guid) {
            Guid protocolGuid = guid;
            // Takes the first address info whose protocol matches. Reading AddressInfos here can
            // throw the function-not-supported exception.
            AddressInfo addressInfo = AddressInfos.FirstOrDefault(delegate (AddressInfo elem)
            {
                return elem.ProtocolId == protocolGuid;
            });
            if (addressInfo == null || addressInfo.DeviceAddresses.Count == 0) {
                return null;
            }

            // The resolved provider can be null, and that case returns null below rather than
            // throwing.
            ICustomBusAddressProviderFdt2 customBusAddressProviderFdt = base.IocContainer.Resolve<ICustomBusAddressProviderFdt2>(false);
            if (customBusAddressProviderFdt == null || !((ICustomBusAddressProvider)customBusAddressProviderFdt).IsProtocolSupported(protocolGuid)) {
                return null;
            }

            // Only the first device address of the protocol is converted; any further addresses
            // are not used.
            return customBusAddressProviderFdt.GetBusAddressForFdt2(protocolGuid, addressInfo.DeviceAddresses[0]);
        }

        public override void RemoveAndDisposeDtm(bool dtmIsDead) {
            try {
                // The container is read from the holder before the holder is disposed, and the
                // dispose request goes to that container afterwards.
                DtmContainerHolder dtmContainerHolder = ((IDtmContainerManagerBase)dtmContainerManager).TryGetDtmContainer(base.SystemTag);
                if (dtmContainerHolder != null) {
                    IDtmContainerFdt2 dtmContainer = (IDtmContainerFdt2)dtmContainerHolder.DtmContainer;
                    dtmContainerHolder.Dispose();
                    ((IDtmContainer)dtmContainer).DisposeRequest(dtmIsDead);
                }
            } catch (Exception) {
                // When the DTM is already known to be dead, errors while disposing the container
                // are swallowed so the base removal still runs; otherwise they propagate and the
                // base removal is skipped.
                if (!dtmIsDead) {
                    throw;
                }
            }

            base.RemoveAndDisposeDtm(dtmIsDead);
        }

        public void ImportDtm(ImportOverallArguments overallArguments, Fdt.Frame.ImportExport.DtmNode dtmNode, Dictionary<Fdt.Frame.TopologyNode, Fdt.Frame.TopologyNode> childDTMMapping) {
            // The cast throws InvalidCastException when the node is not an FDT 2 node.
            Fdt.Frame.ImportExport.Fdt2DtmNode fdt2DtmNode = (Fdt.Frame.ImportExport.Fdt2DtmNode)dtmNode;

            base.DtmData.XmlParameterTag = fdt2DtmNode.DtmSystemGuiLabel;
            _ = fdt2DtmNode.Address;

            ImportBehavior behavior = overallArguments.Behavior;

            // Data is imported only when requested and the node carries instance data. Otherwise
            // the DTM is just started as a new one, unless the behavior says not to start it.
            if (overallArguments.WithDtmData && fdt2DtmNode.ImportExportDataset != null && fdt2DtmNode.ImportExportDataset.InstanceData != null) {

                // The data stays locked from here until Unlock below, also when the copy fails.
                base.DtmData.Lock(out var owner);
                try {
                    Fdt.Frame.ImportExport.ImportExportDataset importExportDataset = fdt2DtmNode.ImportExportDataset;
                    Fdt.Frame.Storage.IDataset persistentData = base.DtmData.PersistentData;
                    // All subset writes share one transaction; on any exception it is closed
                    // without commit and the exception is rethrown.
                    persistentData.StartTransaction();
                    try {
                        persistentData.FormatId = importExportDataset.FormatId;

                        Fdt.Frame.Storage.IDataSubsetDictionary instanceData = persistentData.InstanceData;
                        ((IDatasetLockReceiver)instanceData).OnDatasetLocked(isLocked: true);

                        foreach (Fdt.Frame.ImportExport.ImportExportDataSubset item in importExportDataset.InstanceData) {
                            Fdt.Frame.Storage.IDataSubset dataSubset;
                            // An existing key has its data overwritten; a new key is added
                            // together with its data.
                            if (instanceData.ContainsKey(item.Key)) {

                                dataSubset = instanceData[item.Key];
                                ((IDatasetLockReceiver)dataSubset).OnDatasetLocked(isLocked: true);
                                dataSubset.WriteData(item.Data);
                            } else {
                                dataSubset = instanceData.Add(item.Key, item.Data);
                                ((IDatasetLockReceiver)dataSubset).OnDatasetLocked(isLocked: true);
                            }

                            // The descriptor is copied in both cases and replaces any existing
                            // one.
                            dataSubset.Descriptor = item.Descriptor;
                            ((IDatasetLockReceiver)dataSubset).OnDatasetLocked(isLocked: false);
                        }

                        ((IDatasetLockReceiver)instanceData).OnDatasetLocked(isLocked: false);
                    } catch (Exception) {
                        persistentData.CloseTransaction(commitData: false);
                        throw;
                    }
                    // Closes the transaction, committing the subsets just written.
                    persistentData.CloseTransaction(commitData: true);

                    if (behavior.NotStartDtm) {
                        // When the DTM is not started now, the child mapping is stored on the data
                        // instead of being passed to DTM creation below.
                        base.DtmData.ChildIdMapping = childDTMMapping;
                    }
                } finally {
                    base.DtmData.Unlock();
                }

                // Engineering data is saved after Unlock and before any DTM is created from the
                // imported data.
                SaveEngineeringData();
                if (!behavior.NotStartDtm) {
                    try {
                        // The container returned here is disposed immediately.
                        using (dtmContainerManager.CreateDtmFromImportData(base.DtmData, InternalFactoryFdt2.Map(childDTMMapping))) { }
                    } catch (DTMNotInstalledException) {
                        // A missing DTM installation is tolerated only when the behavior allows
                        // it; other exceptions always propagate.
                        if (!behavior.SucceedEvenDtmNotInstalled) {
                            throw;
                        }
                    }
                } else {
                    base.DtmData.ImportedButNotStarted = true;
                }
            } else if (!behavior.NotStartDtm) {
                StartNewDtm();
            }
        }

        public void ReplaceByNewDeviceType(ITypeInfoProvider typeInfo) {
            base.DtmData.InitalizeDeviceTypeInfo(typeInfo);
            base.SaveEngineeringData();
        }

        public void OnChildDtmEvent(ChildDtmEventArguments eventArgs) {
            // The child event is forwarded through the container manager to the container for this
            // system tag.
            dtmContainerManager.LoadDtmAndExecute(base.SystemTag, delegate (IDtmContainerFdt2 dtm)
            {
                ((IDtmContainer)dtm).OnChildDtmEvent(eventArgs);
            });
        }

        /// <summary>
        /// Record changes raise no list event for this entry.
        /// </summary>
        protected override void OnDtmDataRecordChanged(object sender, MelmeNix.Runtime.UserInformation owner, string className, string key) {
        }

        /// <summary>
        /// Every data change, whatever its key, is reported as a parameter change of this DTM.
        /// </summary>
        protected override void OnDtmDataDataChanged(object sender, string key) {
            ((MelmeNix.Runtime.DTMProxyEvents)DtmListEvents).OnDtmParameterChanged(base.DtmList, base.DTMID);
        }

        protected void LogEvent(MelmeNix.Runtime.LogEventTypeEnum type, string message, params object[] data) {

            // Without an event logging aspect the call does nothing.
            if (EventLoggingAspect == null) {
                return;
            }

            MelmeNix.Runtime.LogEvent logEvent = new MelmeNix.Runtime.LogEvent {
                Type = type,
                Source = InternalModuleInfo.ModuleName,
                DtmSystemGuiLabel = TAG,
                DtmId = DTMID,
                Message = message,
                Data = data
            };

            EventLoggingAspect.LogEvent(logEvent);
        }

        /// <summary>
        /// The DTM as a node of an import/export topology. A single protocol with a single address exports that
        /// address; several addresses export a marker text instead.
        /// </summary>
        public Fdt.Frame.ImportExport.DtmNode ExportDtm(bool withDtmData, ExportBehavior behavior) {
            string address = string.Empty;
            // Only address infos with at least one device address count. For example, one protocol
            // with two addresses gives the multiple-addresses marker, two protocols with one
            // address each give the multiple-address-info marker, and none leaves the address
            // empty.
            AddressInfo[] addressInfos = AddressInfos.Where(a => a.DeviceAddresses != null && a.DeviceAddresses.Count > 0).ToArray();
            if (addressInfos.Length == 1 && addressInfos[0].DeviceAddresses.Count == 1) {
                address = addressInfos[0].DeviceAddresses[0].Address;
            } else if (addressInfos.Length == 1) {
                address = DtmRuntimeFdt2Resources.ExportMultipleDeviceAddressesDetected;
            } else if (addressInfos.Length > 1) {
                address = DtmRuntimeFdt2Resources.ExportMultipleAddressInfoDetected;
            }

            // Instance data is exported only when withDtmData is true; the channel nodes also
            // receive that flag.
            return new Fdt.Frame.ImportExport.Fdt2DtmNode {
                ChannelNodes = GetCommunicationChannelNodes(withDtmData),
                DtmInfo = Fdt2DtmInfoFromDtmCatalogList(),
                ImportExportDataset = withDtmData ? Fdt2Dataset() : null,
                DtmSystemGuiLabel = TAG,
                DtmSystemTag = SystemTag,
                ActiveType = TypeInfoProviderFdt2.Fdt2TypeInfo,
                Address = address
            };
        }

        private Fdt.Frame.ImportExport.ImportExportDataset Fdt2Dataset() {

            Fdt.Frame.Storage.IDataset persistentData = base.DtmData.PersistentData;

            // Bulk data is always exported as an empty list.
            var bulkData = new Fdt.FdtList<Fdt.Frame.ImportExport.ImportExportDataSubset>();

            Fdt.FdtList<Fdt.Frame.ImportExport.ImportExportDataSubset> instanceData = new Fdt.FdtList<Fdt.Frame.ImportExport.ImportExportDataSubset>();

            // Each stored subset is read and copied with its key and descriptor.
            instanceData.AddRange(persistentData.InstanceData.Select(x => new Fdt.Frame.ImportExport.ImportExportDataSubset(key: x.Value.Key, data: x.Value.ReadData()) { Descriptor = x.Value.Descriptor }));

            var importExportDataset = new Fdt.Frame.ImportExport.ImportExportDataset(persistentData.FormatId, InternalFactoryFdt2.GetValidListFdt3<Fdt.Frame.ImportExport.ImportExportDataSubset>(instanceData)) {
                BulkData = InternalFactoryFdt2.GetValidListFdt3(bulkData)
            };

            return importExportDataset;
        }

        private Fdt.Frame.ImportExport.Fdt2.Fdt2DtmInfo Fdt2DtmInfoFromDtmCatalogList() {

            // The catalog proxy is disposed after this device type's entry has been mapped to its
            // export form.
            using (MelmeNix.DtmRuntime.ICatalogProxy catalogProxy = base.DtmList.GetCatalogProxy()) {

                // The cast throws when the catalog entry for this device type is not an FDT 2
                // entry.
                MelmeNix.Runtime.IDtmInfoEntryFdt2 dtmInfoEntryFdt2 = (MelmeNix.Runtime.IDtmInfoEntryFdt2)catalogProxy.GetDeviceTypeInfoEntry(base.DtmData.DeviceTypeInfo).DTM;
                return DataMapper.DataMap<Fdt.Dtm.DtmInfo, Fdt.Frame.ImportExport.Fdt2.Fdt2DtmInfo>(dtmInfoEntryFdt2.DtmInfoFdt2);
            }
        }

        /// <summary>
        /// These explicit interface members forward to the base class.
        /// </summary>
        MelmeNix.DtmRuntime.Data.IDtmData IDtmRuntimeListItem.DtmData {
            get {
                return base.DtmData;
            }
        }
        void IDtmRuntimeListItem.SaveEngineeringData() {
            base.SaveEngineeringData();
        }
        void IDtmRuntimeListItem.LoadEngineeringData() {
            base.LoadEngineeringData();
        }

        string MelmeNix.Runtime.IDTMListItem.DTMID { get => base.DTMID; }

        System.Guid MelmeNix.Runtime.IDTMListItem.SystemTag { get => base.SystemTag; }

        string MelmeNix.Runtime.IDTMListItem.TAG { get => base.TAG; }

        MelmeNix.Runtime.ITypeInfoProvider MelmeNix.Runtime.IDTMListItem.DTMTypeInfo { get => base.DTMTypeInfo; }

        MelmeNix.Runtime.ITypeInfoProvider MelmeNix.Runtime.IDTMListItem.OriginalTypeInfo { get => base.OriginalTypeInfo; }

        MelmeNix.Runtime.ICustomAttributes MelmeNix.Runtime.IDTMListItem.CustomAttributes { get => base.CustomAttributes; }

        bool MelmeNix.Runtime.IDTMListItem.IsInstalled { get => base.IsInstalled; }

        System.Collections.Generic.IReadOnlyCollection<MelmeNix.Runtime.BusProtocol> MelmeNix.Runtime.IDTMListItem.GetActiveProtocols() {
            return base.GetActiveProtocols();
        }
    }
}
