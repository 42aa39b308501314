using Fdt;
using Fdt.Dtm;
using Fdt.Frame;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmInterop.Interfaces;
using MelmeNix.DtmRuntime.Common;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt1.Project.Internal;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.DtmRuntime.Interfaces;
using MelmeNix.DtmRuntime.Interfaces.Fdt1;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Native;
using MelmeNix.Runtime.Utilities.Validation;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// List entry for one FDT 1.x DTM; holds the FDT 1.x data and the container manager used to
    /// reach the running DTM instance by its system tag.
    /// </summary>
    internal class DtmListItemFdt1 : DtmListItemBase, ILoggingAspectProvider, IDtmRuntimeListItem, IDTMListItem, IDtmRuntimeListItemFdt1, IFdt1DTMListItem
    {
        /// <summary>
        /// Access to the <see cref="IDtmDataFdt1"/> instance which is associated to this <see cref="DtmListItemFdt1"/>.
        /// </summary>
        private readonly IDtmDataFdt1 m_Data;

        /// <summary>
        /// Containermanager to talk with the dtm container
        /// </summary>
        private DtmContainerManagerFdt1 m_ContainerManager;

        /// <summary>
        /// Cached once per process for all list items; the setting is read on first use and later
        /// changes to it are not seen.
        /// </summary>
        private static bool? s_TreatProgIdAvailableFdt1DtmAsInstalled = null;

        public DtmListItemFdt1(IBaseAspects aspects, IDtmContainerManagerFdt1 dtmContainerManager, IDtmRuntimeDtmList dtmList, IDtmData dtmData, ITypeInfoProvider originalTypeInfo)
            : base(aspects, dtmList, dtmData, originalTypeInfo)
        {
            // The data must implement IDtmDataFdt1, otherwise construction fails with an
            // ArgumentException before any container manager is stored.
            m_Data = dtmData as IDtmDataFdt1 ?? throw new ArgumentException(
                RuntimeFrameResources.ArgumentMustImplement0, nameof(dtmData));
            SetDtmContainerManager(dtmContainerManager);
        }

        #region Public members
        /// <summary>
        /// Returns the bus address(es).
        /// </summary>
        public virtual BusAddress[] BusAddresses
        {
            get
            {
                BusAddress[] busAddresses = m_Data.BusAddressFdt1;
                // Only the first address decides whether an address is known; the getter indexes
                // element zero and so expects a non-empty array.
                BusAddress busAddress = busAddresses[0];
                // An entry with neither an address string nor bus information XML counts as no
                // address, except for host application DTMs, which may legitimately have none.
                if (string.IsNullOrEmpty(busAddress.BusAddressString)
                    && string.IsNullOrEmpty(busAddress.BusInformationXml)
                    && DTMTypeInfo.DTMType != DtmCategory.Fdt1HostApplication)
                {
                    throw new DTMFunctionNotSupportedException(null, DtmData.DtmId,
                        RuntimeFrameResources.DtmFunctionNotSupportedExceptionCannotRequestDeviceAddress);
                }
                else
                {
                    return busAddresses;
                }
            }
        }

        /// <summary>
        /// Provides static type information specifically for FDT 1.x DTM's
        /// </summary>
        public ITypeInfoProviderFdt1 TypeInfoProviderFdt1 => (ITypeInfoProviderFdt1)DTMTypeInfo;

        /// <summary>
        /// Get the <see cref="DtmContainerManagerFdt1"/>.
        /// </summary>
        /// <remarks>
        /// The returned container manager is specially to talk with the DTM container.
        /// </remarks>
        public DtmContainerManagerFdt1 ContainerManager => m_ContainerManager;

        /// <summary>
        /// Saves the DtmContainerManager
        /// </summary>
        /// <param name="containerManager">The DTM Container Manager to use</param>
        private void SetDtmContainerManager(IDtmContainerManagerFdt1 containerManager)
        {
            m_ContainerManager = (DtmContainerManagerFdt1)containerManager;
        }

        /// <summary>
        /// Returns the DTM ProgId
        /// </summary>
        /// <remarks>
        /// Is empty if the DTM data do not provide FDT 1.x type information.
        /// </remarks>
        public string DtmProgId
        {
            get
            {
                ITypeInfoProviderFdt1 ti = DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;
                if (ti is null)
                {
                    return string.Empty;
                }
                else
                {
                    return ti.DtmProgId;
                }
            }
        }

        /// <summary>
        /// Gets the current <see cref="DTMStateEnum"/>.
        /// </summary>
        public DTMStateEnum DTMState
        {
            get
            {
                // Stays ProprietarySettings when no DTM instance is running, because the fail
                // callback is null and the value is never overwritten.
                DTMStateEnum dtmState = DTMStateEnum.ProprietarySettings;
                TryGetDtmAndExecute((container) =>
                {
                    dtmState = container.ExternalDtmState;
                }, null);
                return dtmState;
            }
        }

        /// <summary>
        /// Gets the DTM DtmState
        /// </summary>
        public DTMStateMachineEnum FdtDtmState
        {
            get
            {
                // CreateNewDtm is reported whenever no running DTM instance could be reached.
                var state = DTMStateMachineEnum.CreateNewDtm;
                TryGetDtmAndExecute((container) => { state = container.DtmState; }, null);
                return state;
            }
        }

        /// <summary>
        /// Returns the Icon from the DTM.
        /// </summary>
        public Icon DeviceIcon
        {
            get
            {
                return DtmList.GetDtmIcon(DtmData.DeviceTypeInfo);
            }
        }

        #endregion

        #region Internal members

        internal bool TreatProgIdAvailableFdt1DtmAsInstalled
        {
            get
            {
                if (!s_TreatProgIdAvailableFdt1DtmAsInstalled.HasValue)
                {
                    // Defaults to true when the setting is absent.
                    s_TreatProgIdAvailableFdt1DtmAsInstalled = Settings.GetSetting(Frame.SettingsIds.FrameProject.TreatProgIdAvailableFdt1DtmAsInstalled, true);
                    return s_TreatProgIdAvailableFdt1DtmAsInstalled.Value;
                }
                return s_TreatProgIdAvailableFdt1DtmAsInstalled.Value;
            }
        }


        #endregion

        #region RuntimeFrame Interface Implementation - IDtmListItemFdt1

        #region DTM Requests
        /// <summary>
        /// Starts the DTM the first time and do some initializations.
        /// </summary>
        public void StartNewDtm()
        {
            StartNewDtm(null);
        }

        /// <summary>
        /// Requests the tag from the device.
        /// </summary>
        /// <remarks>
        /// <para>With this method the RuntimeFrame can request the device tag from the DTM.</para>
        /// </remarks>
        public void RequestTagFromDtm()
        {
            TryGetDtmAndExecute((IDtmContainerFdt1 container) =>
            {
                DtmData.XmlParameterTag = container.GetDtmTag();
            });
        }

        /// <summary>
        /// Reads the bus address from the DTM, loading it if needed; any failure of the DTM call
        /// stores a single empty address instead of propagating.
        /// </summary>
        public void RequestBusAddressFromDtm()
        {
            TryGetDtmAndExecute((IDtmContainerFdt1 container) =>
            {
                try
                {
                    m_Data.BusAddressFdt1 = container.GetBusAddress(false, false);
                }
                catch
                {
                    // Empty string and bus information mark "no address", which makes BusAddresses
                    // throw for non-host DTMs afterwards.
                    m_Data.BusAddressFdt1 = new BusAddress[] { new BusAddress(string.Empty, string.Empty) };
                }
            });
        }

        #endregion

        /// <summary>
        /// Creates the specified custom bus address by <paramref name="protocolGuid"/>.
        /// </summary>
        public ICustomBusAddress GetCustomBusAddress(Guid protocolGuid)
        {
            return Fdt1CustomBusAddressFactory.GetCustomBusAddress(protocolGuid, DtmData, IocContainer);
        }

        /// <summary>
        /// Disposes the DTM (including finializing).
        /// </summary>
        /// <param name="ignoreFinalizingExceptions">If true, exceptions will be ignored on finalizing the DTM.</param>
        public override void RemoveAndDisposeDtm(bool ignoreFinalizingExceptions)
        {
            try
            {
                var systemTag = this.SystemTag;
                var dtmContainerHolder = this.ContainerManager.TryGetDtmContainer(systemTag);
                if (dtmContainerHolder != null)
                {
                    // The container is taken before the holder is disposed, so it can still be
                    // finalized after the reference is released.
                    var dtmContainer = (DtmContainerFdt1)dtmContainerHolder.DtmContainer;
                    dtmContainerHolder.Dispose();
                    dtmContainer.RemoveAndDisposeDtm(ignoreFinalizingExceptions);
                    // The manager entry is removed only after the container itself is disposed.
                    this.ContainerManager.DisposeDtm(systemTag, ignoreFinalizingExceptions, false);
                }
            }
            catch (DTMNotInstalledException)
            {
                // No message box, only a log entry.
                // In many cases this can be treated as not an error.
                this.LogEvent(LogEventTypeEnum.Hint, DtmListItemFdt1Resources.DtmNotFound);
            }
            catch (Exception)
            {
                // Other failures are swallowed only when the caller asked to ignore finalizing
                // exceptions; the base cleanup then still runs.
                if (!ignoreFinalizingExceptions)
                {
                    throw;
                }
            }
            // Also runs after a DTMNotInstalledException, so the list item is removed even when
            // the DTM cannot be loaded.
            base.RemoveAndDisposeDtm(ignoreFinalizingExceptions);
        }

        /// <summary>
        /// Opens the DTM UI window if the DTM contains dialogs.
        /// </summary>
        /// <returns>DTM Proxy for the current DTM.</returns>
        public override IDTMProxy OpenDTM()
        {
            // The loaded holder is disposed on return; the proxy keeps the container it was
            // initialized with.
            using (var dtm = ContainerManager.LoadDtm(SystemTag))
            {
                var proxy = CreateDtmProxyCore();
                proxy.Initialize((DtmContainerFdt1)dtm.DtmContainer, SystemTag, DtmList, this.DtmList.Topology);
                return proxy;
            }
        }

        /// <summary>
        /// Opens the DTM UI window if the DTM contains dialogs.
        /// </summary>
        /// <param name="version"><see cref="FDTVersion">FDT version</see> of the requesting application.</param>
        /// <param name="startStateToReach">Depending on <paramref name="isOnline"/> this state is reached after the state flow started execution.</param>
        /// <param name="isOnline"><c>True</c>, if the DTM should be initialized and <paramref name="startStateToReach"/> checked for online mode.</param>
        /// <returns>DTM Proxy for the current DTM.</returns>
        /// <exception cref="DTMFunctionNotSupportedException">Thrown if <paramref name="startStateToReach"/> is invalid.</exception>
        public IDTMProxy OpenDTM(FDTVersion version, DTMStateMachineEnum startStateToReach, bool isOnline)
        {
            var systemId = GuidConverter.StringToGuid(this.DTMID);
            // Only one open instance per DTM is allowed; a second call while a container exists
            // fails.
            if (ContainerManager.TryGetDtmContainer(systemId) != null)
            {
                throw new InvalidOperationException(FrameProjectResources.DtmListItem010);
            }

            IDtmContainerFdt1 dtmContainer;
            if (isOnline)
            {
                // If we are going online we want to start a new device DTM instance
                dtmContainer = ContainerManager.PrepareForStartNewDtm();
                // Events are registered before the DTM starts so that events raised during start
                // are delivered to the list.
                RegisterDtmListForDtmContainerEvents(dtmContainer);
                ContainerManager.StartNewDtm(DtmData, dtmContainer, startStateToReach, version);
            }
            else
            {
                // Offline mode cannot reach the online states Engineering or Process.
                if (startStateToReach == DTMStateMachineEnum.Engineering || startStateToReach == DTMStateMachineEnum.Process)
                {
                    throw new DTMFunctionNotSupportedException(this, this.DTMID,
                        FrameProjectResources.DtmListItem009);
                }

                dtmContainer = ContainerManager.LoadDtm(this.SystemTag, startStateToReach, version);
            }

            // Keeps a task reference on the container while the proxy is created and initialized.
            using (new ReferenceHolder(dtmContainer.TaskReferences, this, nameof(OpenDTM)))
            {
                var dtmProxy = CreateDtmProxyCore();
                dtmProxy.Initialize(dtmContainer, systemId, this.DtmList, this.DtmList.Topology);
                return dtmProxy;
            }
        }

        /// <summary>
        /// Exports the current DTM.
        /// </summary>
        /// <param name="deepExport"><c>True</c> if the DTM itself exports its data, otherwise only the type information of the list item will be exported.</param>
        /// <param name="behavior">The export behavior.</param>
        /// <returns>The overall information about the DTM.</returns>
        public DtmNode ExportDtm(bool deepExport, ExportBehavior behavior)
        {
            Fdt1DtmNode dtmNode = new Fdt1DtmNode();
            dtmNode.DtmSystemTag = this.SystemTag;
            dtmNode.DtmSystemGuiLabel = this.TAG;
            dtmNode.ChannelNodes = this.GetCommunicationChannelNodes(deepExport);

            // A missing tag would leave the exported node without a label, so the device type name
            // is used instead and a hint is logged.
            if (string.IsNullOrEmpty(dtmNode.DtmSystemGuiLabel))
            {
                var message = string.Format(DtmListItemFdt1Resources.ExportTagNullHint, DtmData.DeviceTypeInfo.Name);
                this.LogEvent(LogEventTypeEnum.Hint, message);
                dtmNode.DtmSystemGuiLabel = DtmData.DeviceTypeInfo.Name;
            }

            if (deepExport)
            {
                TryGetDtmAndExecute((IDtmContainerFdt1 container) =>
                {
                    DTMImportExportData ied = ((DtmContainerFdt1)container).ExportDtm(ExportType.ImportExport, behavior);
                    dtmNode.DtmInfoXml = ied.ExportXtmNodeToXML();
                    dtmNode.Dataset = ied.ExportDatasetToXML();
                });
            }
            else
            {
                // Shallow export writes only type information, id and tag; the dataset is
                // deliberately empty.
                DTMImportExportData ied = new DTMImportExportData(
                    this.DTMTypeInfo, this.DTMID, this.TAG);
                dtmNode.DtmInfoXml = ied.ExportXtmNodeToXML();
                dtmNode.Dataset = string.Empty;
            }

            if (DtmData != null)
            {
                dtmNode.Address = DtmData.CurrentBusAddressString;
            }

            return dtmNode;
        }

        public void ImportDtm(ImportOverallArguments args, DtmNode node, Dictionary<TopologyNode, TopologyNode> identifiables)
        {
            // Only FDT 1.x nodes can be imported here; other node kinds are rejected.
            if (!(node is Fdt1DtmNode fdt1Node))
            {
                throw new ArgumentException();
            }

            if (this.DtmData != null)
            {
                // The address from the node is taken before the import so it is part of the data
                // when the import is saved.
                this.DtmData.CurrentBusAddressString = node.Address;
            }

            var ied = this.ImportFdtDtmNode2ImportExportData(fdt1Node, args.WithDtmData, args.Behavior);
            this.FinishDtmImport(ied, args.Behavior);
        }

        /// <summary>
        /// Replaces the current <see cref="IDtmData"/> instance with the
        /// parameters provided in <paramref name="deviceType" /> instance.
        /// </summary>
        /// <param name="deviceType">The device type.</param>
        public void ReplaceByNewDeviceType(ITypeInfoProvider deviceType)
        {
            this.DtmData.InitalizeDeviceTypeInfo((ITypeInfoProviderFdt1)deviceType);
            this.SaveEngineeringData();
        }

        /// <summary>
        /// Registers the DTM list for child DTM events.
        /// </summary>
        /// <param name="dtmContainer">DTM container to register.</param>
        public void RegisterDtmListForDtmContainerEvents(IDtmContainerFdt1 dtmContainer)
        {
            this.DtmList.RegisterForDtmContainerEvents(dtmContainer.Events);
        }

        /// <summary>
        /// Called if the <see cref="DtmEvents.ChildDtmChanged"/> event has been fired.
        /// </summary>
        /// <param name="arguments"><see cref="ChildDtmEventArguments"/> instance for this event.</param>
        public void OnChildDtmEvent(ChildDtmEventArguments arguments)
        {
            TryGetDtmAndExecute((ctx) =>
            {
                ctx.OnChildDtmEvent(arguments);
            });
        }

        #endregion

        protected virtual DtmProxyFdt1 CreateDtmProxyCore()
        {
            return new DtmProxyFdt1(this);
        }

        /// <summary>
        /// Passes a changed <paramref name="customName"/> as tag to the running DTM,
        /// otherwise notifies listeners that the DTM has changed.
        /// </summary>
        protected override void OnDtmDataRecordChanged(object source, UserInformation userInfo, string propertyName, string customName)
        {
            if (propertyName != MelmeNix.DtmRuntime.Data.ChangedDtmDataCategories.DtmTagChangedEvent)
            {
                return;
            }

            TryGetDtmAndExecute((ctx) =>
            {
                ctx.SetDtmTag(customName, false);
            },
            () =>
            {
                this.DtmListEvents.OnDtmChanged(this.DtmList, this.DTMID);
            });
        }

        /// <summary>
        /// Called if a DTM parameter has been changed, to notify listeners.
        /// </summary>
        protected override void OnDtmDataDataChanged(object source, string dataItemId)
        {
            DtmListEvents.OnDtmParameterChanged(this.DtmList, DTMID);
        }

        protected override bool IsDtmInstalled()
        {
            if (this.DtmData == null)
            {
                return false;
            }

            // If the progId is available, accept the fdt 1.2 DTM as installed!
            return base.IsDtmInstalled() || (TreatProgIdAvailableFdt1DtmAsInstalled && (IsProgIdAvailable(DTMTypeInfo as ITypeInfoProviderFdt1) || IsProgIdAvailable(OriginalTypeInfo as ITypeInfoProviderFdt1)));
        }

        protected void LogEvent(LogEventTypeEnum type, string message, params object[] data)
        {
            if (EventLoggingAspect != null)
            {
                LogEvent logEvent = new LogEvent
                {
                    Type = type,
                    Source = InternalModuleInfo.ModuleName,
                    DtmSystemGuiLabel = TAG,
                    DtmId = DTMID,
                    Message = message,
                    Data = data
                };

                this.EventLoggingAspect.LogEvent(logEvent);
            }
        }

        private static bool IsProgIdAvailable(ITypeInfoProviderFdt1 dti)
        {
            // A null ProgID is passed as an empty string so the COM lookup runs without a null
            // argument.
            return dti is null ? false : MelmeNix.Runtime.Utilities.Fdt1.NativeUtilities.GetTypeFromProgID(dti.DtmProgId ?? string.Empty) != null;
        }

        /// <summary>
        /// Extracts <paramref name="node"/>'s DeviceInfo element and searches for Guid_DtmProgId
        /// or Guid_UniqueID to identify the ProgID.
        /// </summary>
        internal static string FindProgId(
            XmlElement node,
            XmlNamespaceManager nsManager)
        {
            XmlNode progIdNode = node.SelectSingleNode(FDTXmlDef.ProgIdXPathSelector, nsManager);
            if (progIdNode != null)
            {
                // A ProgID given directly in the device info wins over a class id lookup.
                return progIdNode.Attributes[FDTXmlDef.ProgIdAttributeName].Value;
            }
            else
            {
                XmlNode guidNode = node.SelectSingleNode(FDTXmlDef.GuidUniqueIdXPathSelector, nsManager);
                if (guidNode == null)
                {
                    // Empty string means neither a ProgID nor a unique id was found.
                    return string.Empty;
                }
                else
                {
                    string progId = default;
                    // The unique id is read as a COM class id and resolved to its registered
                    // ProgID.
                    Guid clsId = new Guid(guidNode.Attributes[FDTXmlDef.GuidValueAttributeName].Value);
                    Ole32.ProgIDFromCLSID(ref clsId, ref progId);
                    return progId;
                }
            }
        }

        private static void FindProtocolIdentificationIefId(XmlElement outerRootNode,
            XmlNamespaceManager nsManager, bool online,
            out string progId, out string identification, out string ief_id)
        {
            progId = FindProgId(outerRootNode, nsManager);

            // Get current protocol name
            string xpathStr = online
                ? FDTXmlDef.ChildDtmInstantiationXPathSelector
                : FDTXmlDef.ChildDtmInfoFactoryStringXPathSelector;

            XmlNode prot = outerRootNode.SelectSingleNode(xpathStr, nsManager);
            XmlAttribute ifId = prot?.Attributes?[FDTXmlDef.ProtocolNameAttributeName];
            // Null when the protocol node or its name attribute is absent.
            identification = ifId is null ? null : ifId.Value;
            string xpathStrSlaveAddress = xpathStr + FDTXmlDef.SlaveAddressXPathSelector;
            XmlNode slaveAddressNode = outerRootNode.SelectSingleNode(xpathStrSlaveAddress, nsManager);
            // Empty when no slave address node exists.
            ief_id = slaveAddressNode?.Attributes is null ? string.Empty : slaveAddressNode.Attributes[FDTXmlDef.IefIdAttributeName].Value;
        }

        private void TryGetDtmAndExecute(Action<IDtmContainerFdt1> action)
        {
            // Loads the DTM if it is not running yet, so this overload may start it.
            ContainerManager.LoadDtmAndExecute(SystemTag, action);
        }

        private void TryGetDtmAndExecute(Action<IDtmContainerFdt1> success, Action fail)
        {
            // Runs success only on an already reachable DTM, otherwise fail; a null fail does
            // nothing.
            ContainerManager.TryGetDtmAndExecute(SystemTag, success, fail);
        }

        private DTMImportExportData GetDtmImportExportData(Guid systemTag, string tag, XmlDocument dtmInfoXml, ITypeInfoProvider deviceInfo)
        {
            // The system tag is written in braced Guid form.
            var ied = new DTMImportExportData(deviceInfo, systemTag.ToString("B"), tag, null, DTMImportExportData.DTMExportFormatEnum.dtmPersistStream);
            ied.ImportFromXML(dtmInfoXml.InnerXml, this);
            return ied;
        }

        private DTMImportExportData ImportFdtDtmNode2ImportExportData(Fdt1DtmNode node, bool withData, ImportBehavior ib)
        {
            XmlDocument outerDtmInfoXml;
            XmlNamespaceManager nsManager;
            try
            {
                // Validation errors of any kind are reported as an InvalidXMLException carrying
                // the original message.
                var currentXml = this.IocContainer.Resolve<IFdt1Validator>(true).ValidateXmlDataDocument(node.DtmInfoXml, out nsManager);
                outerDtmInfoXml = currentXml;
            }
            catch (Exception e)
            {
                var text = TopologyImportExportManagerResources.ImportExportXML005 + e.Message;
                throw new InvalidXMLException(this, text);
            }

            XmlElement outerRootNode = outerDtmInfoXml.DocumentElement;
            if (outerRootNode == null)
            {
                throw new InvalidXMLException(this, TopologyImportExportManagerResources.ImportExportXML007);
            }

            IDtmRuntimeFactoryProjectScope factory = this.IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>(true);
            ITypeInfoProvider deviceInfo = factory.CreateTypeInfoProvider(node, false);

            using (ICatalogProxy catalog = this.DtmList.GetCatalogProxy())
            {
                // A catalog hit replaces the type information parsed from the XML with the
                // installed one.
                var catalogEntry = catalog.GetDeviceTypeInfoEntry(deviceInfo);
                if (catalogEntry != null)
                {
                    // ...and replaces it with the real bus type information!
                    deviceInfo = this.IocContainer.Resolve<IDtmRuntimeFactoryFrameScope>(true).CreateTypeInfoProvider(catalogEntry);
                }
                else
                {
                    // Without a catalog entry the import goes on only when ProgID-based
                    // installation is accepted, the DTM will not be started, or the caller accepts
                    // missing DTMs.
                    if (!(TreatProgIdAvailableFdt1DtmAsInstalled || ib.NotStartDtm || ib.SucceedEvenDtmNotInstalled))
                    {
                        throw new DTMNotInstalledException(this, string.Empty, RuntimeContainerResources.DeviceTypeNotInstalled);
                    }

                    // Otherwise keep the data from the XML document.
                }
            }

            var ied = GetDtmImportExportData(node.DtmSystemTag, node.DtmSystemGuiLabel, outerDtmInfoXml, deviceInfo);

            // Create new element and add (or not) the Dataset node for the current DeviceType
            var newOuterRootNode = outerDtmInfoXml.CreateElement(FDTXmlDef.ImportExport, FDTXmlDef.FdtUriV12);
            var deviceDataset = outerDtmInfoXml.CreateElement(FDTXmlDef.DtmDataset, FDTXmlDef.FdtUriV12);
            // The dataset is always parsed; it is appended only when data are requested.
            deviceDataset.InnerXml = node.Dataset;

            // Appending moves the root out of the document into the new wrapper element.
            newOuterRootNode.AppendChild(outerRootNode);
            if (withData)
            {
                newOuterRootNode.AppendChild(deviceDataset);
            }

            ied.ImportFromXML(newOuterRootNode.OuterXml, this);

            return ied;
        }

        private void FinishDtmImport(DTMImportExportData ied, ImportBehavior ib)
        {
            // Take the TAG
            string newTag = ied.DeviceTAG;

            // Type information must be set before the container manager imports, which uses this
            // data.
            this.DtmData.InitalizeDeviceTypeInfo(ied.DTMDeviceTypeInfo);
            m_ContainerManager.ImportDtm(ied, this.DtmData, ib);

            this.DtmData.XmlParameterTag = newTag;

            if (!ib.NotStartDtm)
            {
                try
                {
                    // Restoring the old tag
                    TryGetDtmAndExecute((container) =>
                    {
                        container.SetDtmTag(newTag, true);
                    });
                }
                catch (DTMNotInstalledException)
                {
                    if (!ib.SucceedEvenDtmNotInstalled)
                    {
                        throw;
                    }
                }
            }

            // use the address supplied by the import
            BusAddress ba = ied.BusAddress;
            // An imported address wins; otherwise the running DTM is asked, or a marker address is
            // stored when it is not started.
            if (ba != null && !string.IsNullOrEmpty(ba.BusAddressString))
            {
                m_Data.BusAddressFdt1 = new BusAddress[] { ba };
            }
            else if (!ib.NotStartDtm)
            {
                // We must have an address. This is the main requirement for the whole import, afterwards.
                // So try to receive the address from the DTM. If the DTM is not installed, this fails.
                try
                {
                    RequestBusAddressFromDtm();
                }
                catch (DTMNotInstalledException)
                {
                    if (!ib.SucceedEvenDtmNotInstalled)
                    {
                        throw;
                    }
                }
            }
            else
            {
                // an empty/marker address
                m_Data.BusAddressFdt1 = new BusAddress[] { new BusAddress(string.Empty, string.Empty) };
            }

            // Saved in every path, also when the DTM is not started.
            this.SaveEngineeringData();

            if (ib.NotStartDtm)
            {
                return;
            }

            // Registration happens only for a running DTM; the fail callback is null so a missing
            // instance is ignored.
            TryGetDtmAndExecute((container) =>
            {
                container.SaveDtm();

                this.RegisterDtmListForDtmContainerEvents(container);
            }, null);
        }

        private void UnregisterDtmListFromDtmContainerEvents(IDtmContainerFdt1 dtmContainer)
        {
            // DtmList may be null here, so unregistration is skipped rather than failing.
            this.DtmList?.UnregisterFromDtmContainerEvents(dtmContainer.Events);
        }

        private void StartNewDtm(BusAddress ba)
        {
            // Events are registered before start and removed again if any step fails, so no stale
            // registration remains.
            var newDtm = ContainerManager.PrepareForStartNewDtm();
            RegisterDtmListForDtmContainerEvents(newDtm);

            try
            {
                ContainerManager.StartNewDtm(DtmData, newDtm);
                // The tag is read before the address so both come from the freshly started DTM.
                this.RequestTagFromDtm();
                if (ba != null)
                {
                    this.m_Data.BusAddressFdt1 = new BusAddress[] { ba };
                }
                else
                {
                    RequestBusAddressFromDtm();
                }
                this.SaveEngineeringData();
            }
            catch
            {
                this.UnregisterDtmListFromDtmContainerEvents(newDtm);
                throw;
            }
        }

        #region Explicitly implemented DTM list item functions

        /// <summary>
        /// Returns the underlying <see cref="IDtmData"/> instance.
        /// </summary>
        IDtmData IDtmRuntimeListItem.DtmData
        {
            get
            {
                return this.DtmData;
            }
        }

        /// <summary>
        /// Saves the DataItem, it calls the base method.
        /// </summary>
        void IDtmRuntimeListItem.SaveEngineeringData()
        {
            this.SaveEngineeringData();
        }

        /// <summary>
        /// Loads the DataItem, it calls the base method.
        /// </summary>
        void IDtmRuntimeListItem.LoadEngineeringData()
        {
            this.LoadEngineeringData();
        }

        #endregion

        #region Explicitly implemented IDTMListItem functions

        /// <summary>
        /// Returns the FDT device identifier.
        /// </summary>
        string IDTMListItem.DTMID
        {
            get { return this.DTMID; }
        }

        /// <summary>
        /// Returns the object identifier.
        /// </summary>
        Guid IDTMListItem.SystemTag
        {
            get { return this.SystemTag; }
        }

        /// <summary>
        /// Returns the DTM tag.
        /// </summary>
        string IDTMListItem.TAG
        {
            get { return this.TAG; }
        }

        /// <summary>
        /// Returns the DTM type info.
        /// </summary>
        ITypeInfoProvider IDTMListItem.DTMTypeInfo
        {
            get { return this.DTMTypeInfo; }
        }

        /// <summary>
        /// Original device type information.
        /// </summary>
        ITypeInfoProvider IDTMListItem.OriginalTypeInfo
        {
            get { return this.OriginalTypeInfo; }
        }

        /// <summary>
        /// Custom attributes for the device.
        /// </summary>
        ICustomAttributes IDTMListItem.CustomAttributes
        {
            get { return this.CustomAttributes; }
        }

        /// <summary>
        /// Returns if the DTM is installed.
        /// </summary>
        bool IDTMListItem.IsInstalled
        {
            get { return this.IsInstalled; }
        }

        /// <summary>
        /// Return the List of Active Protols
        /// </summary>
        IReadOnlyCollection<BusProtocol> IDTMListItem.GetActiveProtocols()
        {
            return this.GetActiveProtocols();
        }

        #endregion
    }
}
