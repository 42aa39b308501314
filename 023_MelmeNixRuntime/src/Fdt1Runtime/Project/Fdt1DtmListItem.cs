/*
 * Keeps one project-list entry for a DTM in step with the container that runs it, and provides a
 * module proxy type. Most work is routed by DTMID through a container manager, either with a
 * load-and-run wrapper or with a try-variant that can take an alternative action. Export builds an
 * Fdt1DtmNode from the stored tag, the channels and, optionally, the DTM's own data. Import
 * validates the node's XML, resolves type info from the catalog or builds it locally, and then
 * rebuilds and imports a DTMNode element. It then sets the tag and bus address, saves the
 * engineering data and, if the DTM may be started, saves the DTM and hooks its events. Resolved
 * bus addresses are cached in CurrentBusAddressString so later lookups can skip the DTM.
 */
namespace MelmeNix.Runtime.Fdt1Runtime.Project {
    using Fdt;
    using Fdt.Frame;
    using Fdt.Frame.ImportExport;
    using Fdt.FrameComponent.Utilities;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.ComponentImplementation.Project;
    using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
    using MelmeNix.Runtime.ComponentImplementation.Utilities;
    using MelmeNix.Runtime.Data;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Fdt1Runtime.Project.Internal;
    using MelmeNix.Runtime.Fdt2Runtime.Project;
    using MelmeNix.Runtime.FdtInterop;
    using MelmeNix.Runtime.Resources;
    using MelmeNix.Runtime.Xml;
    using Fdt.ClrExtension;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Xml;
    using System.Xml.XPath;

    /// <summary>
    /// Each instance uses exactly one of two managers: the first constructor sets ContainerManager,
    /// the second sets Fdt2ContainerManager, and the other property stays null.
    /// </summary>
    internal class Fdt1DtmListItem : DtmListItemBase, IFdt1DTMListItem {      
        /// <summary>
        /// Leaves Fdt2ContainerManager null, so StartNewDtm takes the branch that prepares,
        /// registers and starts an Fdt1DtmContainer.
        /// </summary>
        public Fdt1DtmListItem(BaseAspects baseAspects, Fdt1DtmContainerManager containerManager, DtmList dtmList, IDtmData dtmData, TypeInfoProvider typeInfoProvider) 
            : base(baseAspects, dtmList, dtmData, typeInfoProvider) {
            this.ContainerManager = containerManager;
        }

        /// <summary>
        /// Leaves ContainerManager null, so StartNewDtm takes the branch that starts the DTM
        /// through the FDT2 manager.
        /// </summary>
        public Fdt1DtmListItem(BaseAspects baseAspects, Fdt2DtmContainerManager fdt2ContainerManager, DtmList dtmList, IDtmData dtmData, TypeInfoProvider typeInfoProvider)
            : base(baseAspects, dtmList, dtmData, typeInfoProvider) {
            this.Fdt2ContainerManager = fdt2ContainerManager;
        }

        #region Protected/internal methods inherited from DtmListItemBase      
       
        /// <summary>
        /// Reacts only to tag changes and returns at once for any other changedData value. The new
        /// tag from changeInfo is pushed to the container, and the second lambda, which raises
        /// OnDtmChanged on the list, is handed to the manager as the alternative action.
        /// </summary>
        protected override void OnDtmDataRecordChanged(object sender, UserInformation userInfo, string changedData, string changeInfo) {
            if (changedData != "DTMTAG_Changed") {
                return;
            }

            this.TryGetDtmAndExecute(
                container => container.SetDtmTag(changeInfo, false /* doesn't claim for exclusive device usage */),
                () => { this.DtmList.Events.OnDtmChanged(this.DtmList, this.DTMID); });
        }
        
        /// <summary>
        /// Every data change is forwarded as a parameter-changed event on the list; the parameter
        /// argument itself is not used.
        /// </summary>
        protected override void OnDtmDataDataChanged(object sender, string parameter) {
            this.DtmList.Events.OnDtmParameterChanged(DtmList, DTMID);
        }

        /// <summary>
        /// Address changes are the only child notification here that passes true for
        /// triggerDataChangedEvent; the protocol and the address list are ignored.
        /// </summary>
        internal override void OnAddressInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses) {
            this.HandleChildParameterChanged(childDtmSystemTag, true);
        }

        /// <summary>
        /// Like the other child notifications below, this ignores the changed-item list and passes
        /// only the child's system tag on, with the flag false.
        /// </summary>
        internal override void OnInstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData) {
            this.HandleChildParameterChanged(childDtmSystemTag, false);
        }

        internal override void OnInstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData) {
            this.HandleChildParameterChanged(childDtmSystemTag, false);
        }

        internal override void OnDeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData) {
            this.HandleChildParameterChanged(childDtmSystemTag, false);
        }

        /// <summary>
        /// Protocol id and changed network items are not used; the container only learns which
        /// child changed.
        /// </summary>
        internal override void OnNetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems) {
            this.HandleChildParameterChanged(childDtmSystemTag, false);
        }

        internal override void OnProcessDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos) {
            this.HandleChildParameterChanged(childDtmSystemTag, false);
        }

        /// <summary>
        /// Export DTM Node for export/import topology and channel data
        /// </summary>
        /// <param name="withDtmData">TRUE - Export complete DTM node; FALSE - Export only DTM node head</param>
        /// <returns>Exported DTM Node</returns>
        internal override DtmNode ExportDtm(bool withDtmData, ExportBehavior behavior) {
            // The node head always comes from DTMID, parsed as a Guid, so an id that is not
            // Guid-formatted throws here. TAG and the channel nodes are also always filled;
            // withDtmData only decides where DtmInfoXml and Dataset come from.
            var fdt1DtmNode = new Fdt1DtmNode {
                DtmSystemTag = new Guid(this.DTMID),
                DtmSystemGuiLabel = this.TAG,
                ChannelNodes = this.GetCommunicationChannelNodes(withDtmData)
            };

            //Because the exported file is schema validated a fallback should here be implement.
            if (string.IsNullOrEmpty(fdt1DtmNode.DtmSystemGuiLabel)) {
                // A device with an empty tag is exported under its device type name, with a
                // warning. For example, tag "" and type "X" give the label "X".
                var message = string.Format("DeviceType '{0}' provides an empty device tag!", this.DtmData.DeviceTypeInfo.Name);
                this.LogEvent(LogEventTypeEnum.warning, message);
                fdt1DtmNode.DtmSystemGuiLabel = this.DtmData.DeviceTypeInfo.Name;
            }

            if (withDtmData) {
                //delegate method call action to load dtm with persistent id
                this.LoadDtmAndExecute(
                    container =>
                    {
                        // For a full export the DTM is loaded and asked once for its import/export
                        // data, and both the XTM node and the dataset are serialized from that one
                        // object.
                        DTMImportExportData containerDtmExportData = container.ExportDtm(ExportType.ImportExport, behavior);
                        fdt1DtmNode.DtmInfoXml = containerDtmExportData.ExportXtmNodeToXML();
                        fdt1DtmNode.Dataset = containerDtmExportData.ExportDatasetToXML();
                    });
            }
            else {
                // A head-only export builds the info XML from the stored type info, id and tag
                // without loading the DTM, and leaves the dataset as an empty string.
                var dtmImportData = new DTMImportExportData(this.DTMTypeInfo, this.DTMID, this.TAG);
                fdt1DtmNode.DtmInfoXml = dtmImportData.ExportXtmNodeToXML();
                fdt1DtmNode.Dataset = string.Empty;
            }

            // The address is copied only when the data object is the concrete DtmData type; other
            // IDtmData implementations leave Address unset.
            if (this.DtmData is MelmeNix.Runtime.Data.DtmData) {
                fdt1DtmNode.Address = (this.DtmData as MelmeNix.Runtime.Data.DtmData).CurrentBusAddressString;
            }

            return fdt1DtmNode;
        }

        /// <summary>
        /// Import DTM Node for export/import topology and channel data
        /// </summary>
        /// <param name="overallArguments">Arguments of the whole import, e.g. whether DTM data is imported too</param>
        /// <param name="dtmNode">DtmNode Node to be imported</param>
        /// <param name="childIdMapping">Required translation table when adding copy of existing DTM nodes</param>
        internal override void ImportDtm(MelmeNix.Runtime.ComponentImplementation.Project.Internal.ImportOverallArguments overallArguments, DtmNode dtmNode, Dictionary<TopologyNode, TopologyNode> childIdMapping) {
            // Only Fdt1DtmNode is accepted; any other DtmNode subtype, or null, ends in an
            // ArgumentException.
            var fdt1DtmNode = dtmNode as Fdt.Frame.ImportExport.Fdt1DtmNode;
            if (fdt1DtmNode == null) {
                throw new ArgumentException();
            }

            // The address is written before any parsing, so it stays set even if the XML later
            // fails validation.
            if (this.DtmData is MelmeNix.Runtime.Data.DtmData) {
                (this.DtmData as MelmeNix.Runtime.Data.DtmData).CurrentBusAddressString = fdt1DtmNode.Address;
            }
            // Parsing and type resolution come first. The private ImportDtm overload then applies
            // the result to DtmData and the container manager.
            var dtmImportExportData = this.GetLegacyDtmImportData(fdt1DtmNode, overallArguments.WithDtmData, overallArguments.Behavior);
            this.ImportDtm(dtmImportExportData, overallArguments.Behavior);
        }

        internal override void ShutdownDtm(bool forced) {
            //Ignore shutdown request
        }
        #endregion Protected/internal methods inherited from DtmListItemBase

        #region Public members
        #region Public methods

        /// <summary>
        /// Swaps the stored type info and persists it; no DTM is loaded or restarted here.
        /// </summary>
        internal void ReplaceByNewDeviceType(Fdt12xTypeInfoProvider typeInfo) {
            //DtmData is stored in frame, typeInfo is only requested, therefore new type info must be replaced in DtmData
            this.DtmData.InitalizeDeviceTypeInfo(typeInfo);

            //Save Freshly imported DTM data
            this.SaveEngineeringData();
        }

        #endregion Public methods

        #region Public properties

        /// <summary>
        /// Returns one or more BusAddress objects to which the DTM is connected. 
        /// </summary>
        public virtual BusAddress[] BusAddresses {
            get {
                var busAdresses = this.DtmData.DeviceBusAddress;
                // Expects at least one entry, and only the first one is checked. If its address
                // string and bus information XML are both empty and the DTM is not a GatewayFdt10,
                // a DTMFunctionNotSupportedException is thrown.
                var busAddress = busAdresses[0];
                if (string.IsNullOrEmpty(busAddress.BusAddressString) && string.IsNullOrEmpty(busAddress.BusInformationXml) && this.DTMTypeInfo.DTMType != Fdt.Dtm.DtmCategory.GatewayFdt10) {
                    throw new DTMFunctionNotSupportedException(null, this.DtmData.DtmId, RuntimeFrameResources.DtmFunctionNotSupportedExceptionCannotRequestDeviceAddress);
                }
                // Otherwise the whole stored array is returned, including any entries after the
                // first.
                return busAdresses;
            }
        }

        /// <summary>
        /// Null for items created with the FDT2 manager, yet most methods below call it directly.
        /// </summary>
        public Fdt1DtmContainerManager ContainerManager {
            get;
            private set;
        }

        /// <summary>
        /// Set only by the second constructor; only the FDT2 branch of StartNewDtm reads it.
        /// </summary>
        public Fdt2DtmContainerManager Fdt2ContainerManager {
            get;
            private set;
        }

        public string DtmProgId {
            get {
                // Yields an empty string instead of throwing when the type info is null or not an
                // Fdt12xTypeInfoProvider.
                var typeInfo = this.DtmData.DeviceTypeInfo as Fdt12xTypeInfoProvider;
                if(typeInfo == null) {
                    return string.Empty;
                }
                return typeInfo.DtmProgId;
            }
        }

        public override DTMStateEnum DTMState {
            get {
                // Starts as destroyed and is overwritten only if the manager runs the action, so a
                // DTM that cannot be reached reads as destroyed.
                DTMStateEnum returnValue = DTMStateEnum.destroyed;
                this.TryGetDtmAndExecute(
                    dtmContainer => returnValue = dtmContainer.ExternalDtmState);

                return returnValue;
            }
        }

        public override DTMStateMachineEnum FdtDtmState {
            get {
                // Same pattern as DTMState: notExisting is kept unless the container action runs.
                DTMStateMachineEnum returnValue = DTMStateMachineEnum.notExisting;
                this.TryGetDtmAndExecute(container => returnValue = container.DtmState);

                return returnValue;
            }
        }

        public override System.Drawing.Icon DeviceIcon {
            get {
                // The list looks the icon up from the device type info on every get; nothing is
                // cached in this item.
                var icon = this.DtmList.GetDtmIcon(this.DtmData.DeviceTypeInfo);
                return icon;
            }
        }
        #endregion Public properties

        #region Public Callbacks
        /// <summary>
        /// This method will be sent to the runtime from the frame internals.
        /// </summary>
        public void StartNewDtm() {
            // No preset address is passed, so the FDT1 path asks the DTM for its bus address and
            // the FDT2 path stores a default BusAddress.
            this.StartNewDtm(null);
        }

        /// <summary>
        /// To be ignored by frame call, because call is forwarded to corresponding dtm!
        /// </summary>
        public void RequestTagFromDtm() {
            // Loads the DTM and copies its current tag into XmlParameterTag of the engineering
            // data.
            this.LoadDtmAndExecute(delegate(Fdt1DtmContainer dtmContainer) {
                //DTM may always export
                this.DtmData.XmlParameterTag = dtmContainer.GetDtmTag();
            });
        }


        public void RequestBusAddressFromDtm() {
            // The try covers only GetBusAddress, so an error there is replaced by one BusAddress
            // made of two empty strings. Errors from loading the DTM itself are outside it and
            // still propagate.
            this.LoadDtmAndExecute(delegate(Fdt1DtmContainer dtmContainer) {
                try {
                    this.DtmData.DeviceBusAddress = dtmContainer.GetBusAddress(false, false);
                }
                catch {
                    this.DtmData.DeviceBusAddress = new[] { new BusAddress(string.Empty, string.Empty) };
                }
            });
        }

        /// <summary>
        /// Delegates entirely to the FDT1 factory, passing this item's data and IoC container.
        /// </summary>
        public override ICustomBusAddress GetCustomBusAddress(Guid protocolId) {
            return Fdt1CustomBusAddressFactory.GetCustomBusAddress(protocolId, this.DtmData, this.IocContainer);
        }

        #endregion Public Callbacks
        #endregion Public members

        private DTMImportExportData CreateDTMImportData(Guid systemTag, string label, XmlDocument document, TypeInfoProvider typeInfoProvider) {
            // The system tag is written in "D" form (32 hex digits with hyphens), and the data is
            // then filled from the document's full markup.
            var importData = new DTMImportExportData(typeInfoProvider, systemTag.ToString("D"), label, null, DTMImportExportData.DTMExportFormatEnum.dtmPersistStream);
            importData.ImportFromXML(document.InnerXml, this);
            return importData;
        }
        
        /// <summary>
        /// COM lookup from a CLSID to its ProgID, called only by GetProgId.
        /// </summary>
        [DllImport("ole32.dll")]
        private static extern int ProgIDFromCLSID([In]ref Guid clsid, [MarshalAs(UnmanagedType.LPWStr)] out string lplpszProgID);
        
        /// <summary>
        /// Resolves the Dtm ProgId for the given catalog entry.
        /// </summary>
        /// <returns>ProgId of the DTM, or an empty string if neither ProgId nor UUID is given</returns>
        private static string GetProgId(XmlElement doc, XmlNamespaceManager NameSpaceManager) {
            // determing device type progid
            System.Xml.XmlNode progidNode = doc.SelectSingleNode("default:ProgId", NameSpaceManager);
            // A ProgId element takes precedence, and its progId attribute is returned as is. The
            // UUID element is read only when ProgId is absent.
            if (progidNode != null) {
                return progidNode.Attributes["progId"].Value;
            }

            XmlNode uuidNode = doc.SelectSingleNode("default:UUID", NameSpaceManager);
            if (uuidNode == null) {
                return string.Empty;
            }

            string progidFromUUID;
            // The uuid attribute must parse as a Guid; the resolved ProgID is returned through the
            // out parameter.
            var guid = new Guid(uuidNode.Attributes["uuid"].Value);
            ProgIDFromCLSID(ref guid, out progidFromUUID);
            return progidFromUUID;
        }
        
        /// <summary>
        /// Reads three catalog lookup keys. They are the ProgID, the dtmDevTypeID attribute of
        /// DtmDeviceType for DTMs or BtmBlockType for blocks, and the name of the nested
        /// VersionInformation element.
        /// </summary>
        private static void ExtractValuesForDeviceTypeInfoEntry(XmlElement documentElement, XmlNamespaceManager namespaceManager, bool isDtm, out string progId, out string deviceTypeId, out string fdtVersionName) {

            progId = GetProgId(documentElement, namespaceManager);
            string xpathTypeInfo = isDtm ? "fdt:DtmDeviceType" : "btm:BtmBlockType";
            var deviceTypeNode = documentElement.SelectSingleNode(xpathTypeInfo, namespaceManager);
            XmlAttribute deviceTypeAttribute = null;
            if (deviceTypeNode != null && deviceTypeNode.Attributes != null) {
                deviceTypeAttribute = deviceTypeNode.Attributes["dtmDevTypeID"];
            }
            // A missing type node or attribute gives null here, while a missing version node gives
            // an empty string.
            deviceTypeId = (deviceTypeAttribute != null) ? deviceTypeAttribute.Value : null;

            // For example, for a block the version is read from
            // btm:BtmBlockType/fdt:VersionInformation.
            string versionXpath = xpathTypeInfo + "/fdt:VersionInformation";
            XmlNode versionNode = documentElement.SelectSingleNode(versionXpath, namespaceManager);
            fdtVersionName = (versionNode != null && versionNode.Attributes != null)
                            ? versionNode.Attributes["name"].Value
                            : string.Empty;
        }

        /// <summary>
        /// Runs an action against the container for this item's DTMID through ContainerManager.
        /// </summary>
        private void LoadDtmAndExecute(Action<Fdt1DtmContainer> action) {
            this.ContainerManager.LoadDtmAndExecute(this.DTMID, action);
        }

        /// <summary>
        /// Same as LoadDtmAndExecute but through the manager's try-variant, with an optional
        /// alternative action passed along unchanged.
        /// </summary>
        private void TryGetDtmAndExecute(Action<Fdt1DtmContainer> action, Action actionAlt = null) {
            this.ContainerManager.TryGetDtmAndExecute(this.DTMID, action, actionAlt);
        }

        /// <summary>
        /// Loads the DTM and tells it which child changed, passing the child's tag as a string from
        /// GuidConverter. The flag says whether a data-changed event should follow.
        /// </summary>
        private void HandleChildParameterChanged(Guid childDtmSystemTag, bool triggerDataChangedEvent) {
            this.LoadDtmAndExecute(
                c => {
                    c.DtmChildParameterChanged(
                        GuidConverter.GuidToString(childDtmSystemTag),
                        triggerDataChangedEvent);
                });
        }
        
        /// <summary>
        /// Works in three phases: validate the info XML and check its root, resolve type info from
        /// the catalog or a local fallback, then rebuild a DTMNode element with the optional
        /// dataset and import it.
        /// </summary>
        private DTMImportExportData GetLegacyDtmImportData(Fdt1DtmNode fdt1DtmNode, bool withDtmData, ImportBehavior behavior) {
            #region Parse XML data
            XmlDocument doc;
            XmlNamespaceManager namespaceForFile;
            try {
                //Validate xml string to find out if its use valid
                doc = this.FDTValidator.ValidateXmlDataDocument(fdt1DtmNode.DtmInfoXml, out namespaceForFile);
            }
            catch (Exception e) {
                // Any validation failure becomes an InvalidXMLException whose text is a resource
                // string followed by the original message; the original exception is not attached.
                string message = TopologyImportExportManagerResources.ImportExportXML005 + e.Message;
                throw new InvalidXMLException(this, message);
            }

            XmlElement documentElement = doc.DocumentElement;
            // The root must exist and its xmlns must be exactly the topology import/export schema;
            // both failures raise the same error.
            if (documentElement == null) {
                throw new InvalidXMLException(this, TopologyImportExportManagerResources.ImportExportXML007);
            }
            XmlAttribute attrXmlns = documentElement.Attributes["xmlns"];
            if (attrXmlns == null || attrXmlns.Value != "x-schema:FDTTopologyImportExportSchema.xml") {
                throw new InvalidXMLException(this, TopologyImportExportManagerResources.ImportExportXML007);
            }

            // These prefixes are added to the validator's namespace manager for the XPath queries
            // below. "default" maps to the root's schema, so "default:ProgId" finds ProgId
            // children of the root.
            namespaceForFile.AddNamespace("dtmInfo", "x-schema:DTMInformationSchema.xml");
            namespaceForFile.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            // both should exists 1xx and 2xx
            namespaceForFile.AddNamespace("btm", "x-schema:BtmDataTypesSchema.xml");
            namespaceForFile.AddNamespace("default", "x-schema:FDTTopologyImportExportSchema.xml");
            #endregion Parse XML data

            #region Find associated typeinfo
            //Take this information from subnodes of DTMInfoXml string
            XmlNode dtmDeviceTypeInfo = documentElement.SelectSingleNode("fdt:DtmDeviceType", namespaceForFile);
            // A DtmDeviceType element marks the node as a DTM; without it the node is treated as a
            // block and BtmBlockType is queried instead.
            bool isDtm = (dtmDeviceTypeInfo != null);
            string progId;
            string deviceTypeId;
            string fdtVersionName;
            ExtractValuesForDeviceTypeInfoEntry(documentElement, namespaceForFile, isDtm, out progId, out deviceTypeId, out fdtVersionName);

            TypeInfoProvider typeInfoProvider;
            // The catalog proxy is disposed when lookup ends, whichever branch runs.
            using (CatalogProxy catalog = this.DtmList.GetCatalogProxy()) {
                DTMCatalogData.DeviceTypeInfoEntry entry = catalog.GetDeviceTypeInfoEntry(progId, deviceTypeId, fdtVersionName);
                if (entry == null) {
                    #region Create a typeinfo/catalogEntry locally
                    // Without a catalog entry, import continues only if the DTM will not be
                    // started or a missing DTM is explicitly allowed; otherwise
                    // DTMNotInstalledException is thrown.
                    if (!behavior.NotStartDtm && !behavior.SucceedEvenDtmNotInstalled) {
                        throw new DTMNotInstalledException(this, string.Empty, "The importing DTM is not installed.");
                    }
                    string dtmXmlString = fdt1DtmNode.DtmInfoXml;
                    // The local provider takes its category and FDT version from the raw info XML,
                    // and its type description from the outer XML of the type element.
                    Fdt.Dtm.DtmCategory dtmType = XmlFunctions.GetDtmType(progId, dtmXmlString, this);
                    FDTVersion fdtVersion = new FDTVersion(dtmXmlString, dtmType);
                    // Drivers use the device type element and blocks use the block type element.
                    var devTypeInfo = documentElement.SelectSingleNode(isDtm ? "./fdt:DtmDeviceType" : "./btm:BtmBlockType", namespaceForFile);
                    //create a Fdt12xTypeInfoProvider that can be temporarily used for import.
                    typeInfoProvider = new Fdt12xTypeInfoProvider(dtmType, progId, devTypeInfo.OuterXml, fdtVersion);
                    #endregion Create a typeinfo/catalogEntry locally
                }
                else {
                    // A catalog hit goes through CreateTypeInfoProvider, which wraps creation
                    // failures in RuntimeFrameException.
                    typeInfoProvider = this.CreateTypeInfoProvider(entry);
                }
            }
            #endregion Find associated typeinfo

            // The first import fills the data from the whole validated document.
            var dtmImportData = this.CreateDTMImportData(fdt1DtmNode.DtmSystemTag, fdt1DtmNode.DtmSystemGuiLabel, doc, typeInfoProvider);
            
            // A DTMNode element is built in the same namespace, and the original root element is
            // moved under it. The Dataset element is appended only when DTM data is imported, and
            // importing this element fills the same object again.
            var tempDoc = doc.CreateElement("DTMNode", "x-schema:FDTTopologyImportExportSchema.xml");
            XmlElement dataset = doc.CreateElement("Dataset", "x-schema:FDTTopologyImportExportSchema.xml");
            
            // The dataset text is parsed as XML whether or not it is appended later, so bad markup
            // throws even when withDtmData is false.
            dataset.InnerXml = fdt1DtmNode.Dataset;
            tempDoc.AppendChild(documentElement);
            //if WithDTMData attribute of ImportExportDTMTopology is false, don't import the dataset
            if (withDtmData) {
                tempDoc.AppendChild(dataset);
            }
            dtmImportData.ImportFromXML(tempDoc.OuterXml, this);
            return dtmImportData;
        }

        /// <summary>
        /// Wraps any creation failure in RuntimeFrameException. The message is chosen from the
        /// entry's FdtVersion, FDT2 or FDT1.2x, and a null entry keeps the FDT1.2x text.
        /// </summary>
        private TypeInfoProvider CreateTypeInfoProvider(DTMCatalogData.DeviceTypeInfoEntry deviceTypeEntry) {
            try {
                return TypeInfoProvider.Create(deviceTypeEntry);
            }
            catch(Exception e) {
                string message = RuntimeFrameResources.RuntimeFrameExceptionFdt12xTypeInfoProviderCanNotBeCreated;
                if (deviceTypeEntry != null) {
                    message = (new FDTVersion(deviceTypeEntry.FdtVersion).IsFdt2X)
                        ? RuntimeFrameResources.RuntimeFrameExceptionFdt2TypeInfoProviderCanNotBeCreated
                        : RuntimeFrameResources.RuntimeFrameExceptionFdt12xTypeInfoProviderCanNotBeCreated;
                }
                throw new RuntimeFrameException(this, message, e);
            }
        }

        private void ImportDtm(DTMImportExportData dtmImportExportData, ImportBehavior behavior) {
            // Type info is set on DtmData before DtmData is handed to the container manager's
            // import. The tag is then written to engineering data before the DTM gets it.
            this.DtmData.InitalizeDeviceTypeInfo(dtmImportExportData.DTMDeviceTypeInfo);
            this.ContainerManager.ImportDtm(dtmImportExportData, this.DtmData, behavior);
            string tag = dtmImportExportData.DeviceTAG;

            // set engineering data
            this.DtmData.XmlParameterTag = tag;

            // When the DTM may be started, the imported tag is pushed with an exclusive-device
            // claim. A DTM that is not installed is tolerated only with
            // SucceedEvenDtmNotInstalled.
            if (!behavior.NotStartDtm) {
                try {
                    this.LoadDtmAndExecute(
                        container => {
                            container.SetDtmTag(
                                tag,
                                true /* claims for exclusive device usage */);
                        });
                }
                catch (DTMNotInstalledException) {
                    if (!behavior.SucceedEvenDtmNotInstalled) {
                        throw;
                    }
                }
            }
			
			// An imported non-empty address wins. Otherwise the DTM is asked if it may be started,
			// and if not, one BusAddress of two empty strings is stored.
			var busAddress = dtmImportExportData.BusAddress;
            // set device address
            if (busAddress != null && !string.IsNullOrEmpty(busAddress.BusAddressString)) {
                this.DtmData.DeviceBusAddress = new[] { busAddress };
            }
            else if (!behavior.NotStartDtm) {
                try {
                    this.RequestBusAddressFromDtm();
                }
                catch (DTMNotInstalledException) {
                    if (!behavior.SucceedEvenDtmNotInstalled) {
                        throw;
                    }
                }
            }
            else {
                this.DtmData.DeviceBusAddress = new[] { new BusAddress(string.Empty, string.Empty) };
            }

            //Save Freshly imported DTM data
            this.SaveEngineeringData();

            // post-processing for DTM import
            if (behavior.NotStartDtm) {
                // With NotStartDtm the method ends after saving engineering data, so the DTM is
                // neither saved nor registered for events.
                return;
            }

            // Uses the try-variant, so SaveDtm and event registration run only if the manager
            // supplies the container.
            this.TryGetDtmAndExecute(
                container => {
                    //call this as last method call because prior methods do modifications that should be transfered into DtmManager.
                    container.SaveDtm();

                    //dtm is imported, so dtm informs us when it is changed.
                    this.RegisterDtmListForDtmContainerEvents(container);
                });
        }

        /// <summary>
        /// Checks DtmList for null, which the register counterpart does not.
        /// </summary>
        private void UnregisterDtmListFromDtmContainerEvents(Fdt1DtmContainer fdt1DtmContainer) {
            if(this.DtmList != null) {
                this.DtmList.UnregisterFromDtmContainerEvents(fdt1DtmContainer.Events);
            }
        }

        private void StartNewDtm(BusAddress busAddress) {
            if (this.ContainerManager != null) {
                // The container is registered for events before the start, so the catch can
                // unregister it and rethrow on any failure in the steps below.
                Fdt1DtmContainer fdt1DtmContainer = this.ContainerManager.PrepareForStartNewDtm();
                this.RegisterDtmListForDtmContainerEvents(fdt1DtmContainer);

                try {
                    this.ContainerManager.StartNewDtm(this.DtmData, fdt1DtmContainer);

                    // After the start, the tag is read back from the DTM; an explicit busAddress
                    // is stored instead of asking the DTM for one.
                    this.RequestTagFromDtm();
                    if (busAddress != null) {
                        this.DtmData.DeviceBusAddress = new[] { busAddress };
                    }
                    else {
                        this.RequestBusAddressFromDtm();
                    }

                    //Save Freshly imported DTM data
                    this.SaveEngineeringData();
                }
                catch {
                    this.UnregisterDtmListFromDtmContainerEvents(fdt1DtmContainer);
                    throw;
                }
            }
            else {
                // The holder returned by the FDT2 start is disposed at once. Only the engineering
                // data is updated here, with the given address or a BusAddress built from an empty
                // string and "0".
                using( var holder = this.Fdt2ContainerManager.StartNewDtm(this.DtmData, false)) {/*empty*/ };
                this.DtmData.DeviceBusAddress = (busAddress != null) ? new[] { busAddress } : new[] { new BusAddress(String.Empty, "0") };
                //Save Freshly imported DTM data
                this.SaveEngineeringData();
            }
        }

        #region IDTMListItem overrides
        /// <summary>
        /// Opens a DTM from the DtmList and returns a DTM proxy object
        /// </summary>
        /// <returns>DTM proxy object</returns>
        public override IDTMProxy OpenDTM() {
            // The proxy is initialized while the container holder is alive, and the holder is
            // disposed when the proxy is returned.
            using(var dtmContainerHolder = this.ContainerManager.LoadDtm(this.DTMID)) {
                var newProxy = this.CreateDtmProxyCore();
                newProxy.Initialize((Fdt1DtmContainer)dtmContainerHolder.DtmContainer, this.DTMID, this.DtmList, this.DtmList.Topology);
                return newProxy;
            }
        }

        /// <summary>
        /// Opens a DTM from the DtmList and returns a DTM proxy object
        /// </summary>
        /// <param name="fdtVersion">Requested FDTVersion of the to be instantiated DTM.</param>
        /// <param name="dtmState">Active state that the DTM should have.</param>
        /// <param name="initNew">True, if a new DTM should be instantiated.</param>
        /// <returns>DTM proxy object</returns>
        public override IDTMProxy OpenDTM(FDTVersion fdtVersion, DTMStateMachineEnum dtmState, bool initNew) {
            // Throws InvalidOperationException if the manager already holds this DTM, so this
            // overload only opens DTMs that are not yet held.
            string dtmId = this.DTMID;

            if(this.ContainerManager.Contains(dtmId)) {
                throw new InvalidOperationException(FrameProjectResources.DtmListItem010);
            }

            Fdt1DtmContainer fdt1DtmContainer;
            // initNew prepares, registers and starts a new container in the requested state and
            // version. Otherwise the DTM is loaded, and the new states newCreated and newEnabled
            // are refused.
            if (initNew) {
                fdt1DtmContainer = this.ContainerManager.PrepareForStartNewDtm();
                this.RegisterDtmListForDtmContainerEvents(fdt1DtmContainer);

                this.ContainerManager.StartNewDtm(this.DtmData, fdt1DtmContainer, dtmState, fdtVersion);
            }
            else {
                if (dtmState == DTMStateMachineEnum.newCreated || dtmState == DTMStateMachineEnum.newEnabled) {
                    throw new DTMFunctionNotSupportedException(this, this.DTMID, FrameProjectResources.DtmListItem009);
                }

                fdt1DtmContainer = this.ContainerManager.LoadDtm(this.DTMID, dtmState, fdtVersion);
            }
            
            // A ReferenceHolder on the container's TaskReferences, labelled "OpenDTM", spans proxy
            // creation and is released when the proxy is returned.
            using (var taskContext = new ReferenceHolder(fdt1DtmContainer.TaskReferences, this, "OpenDTM")) {
                var newProxy = this.CreateDtmProxyCore();
                newProxy.Initialize(fdt1DtmContainer, dtmId, this.DtmList, this.DtmList.Topology);
                return newProxy;
            }
        }

        /// <summary>
        /// Looks in order at the cached CurrentBusAddressString, then the stored BusAddresses, then
        /// the loaded DTM's match for protocolId; "-" means nothing usable was found.
        /// </summary>
        public override string GetDeviceAddressAsString(Guid protocolId) {
            //Fastlane scenario, if BusAddressString exists in DtmData, do not communicate to dtm for busAddresses again!
            if(this.DtmData is MelmeNix.Runtime.Data.DtmData && !string.IsNullOrEmpty((this.DtmData as MelmeNix.Runtime.Data.DtmData).CurrentBusAddressString)) {
                return (this.DtmData as MelmeNix.Runtime.Data.DtmData).CurrentBusAddressString;
            }

            string returnValue = "-";
            BusAddress[] busAddresses;
            try {
                // BusAddresses throws this exception when its first entry is empty, which here
                // simply yields "-".
                busAddresses = this.BusAddresses;
            }
            catch (DTMFunctionNotSupportedException) {
                return returnValue;
            }

            if(busAddresses == null || busAddresses.Length == 0) {
                return returnValue;
            }

            // A single address is marked active. Its string is returned and cached if non-empty,
            // while an empty string gives "-"; for example, "12" is returned and cached.
            if(busAddresses.Length == 1) {
                if(busAddresses[0].IsActiveBusAddress == false) {
                    busAddresses[0].IsActiveBusAddress = true;
                }
                if (!string.IsNullOrEmpty(busAddresses[0].BusAddressString)) {
                    returnValue = busAddresses[0].BusAddressString;
                    //Fastlane... see comment at the beginning of the method!!
                    if (this.DtmData is MelmeNix.Runtime.Data.DtmData) {
                        (this.DtmData as MelmeNix.Runtime.Data.DtmData).CurrentBusAddressString = returnValue; //speed it up!
                    }
                }
                return returnValue;
            }

            // With several addresses, the first active one is returned even if its string is
            // empty; only a non-empty string is cached.
            foreach(var busAddress in busAddresses) {
                if(busAddress.IsActiveBusAddress) {
                    //Fastlane... see comment at the beginning of the method!!
                    if (!string.IsNullOrEmpty(busAddress.BusAddressString) && this.DtmData is MelmeNix.Runtime.Data.DtmData) {
                        (this.DtmData as MelmeNix.Runtime.Data.DtmData).CurrentBusAddressString = busAddress.BusAddressString;
                    }
                    return busAddress.BusAddressString;
                }
            }
            // If no address is active and the DTM is not in the topology, "-" is returned without
            // loading it.
            ITopologyNodeCollection allNodes = this.DtmList.Topology.AllNodes;
            if (!allNodes.Contains(this.DTMID)) {
                return returnValue;
            }
            // Otherwise the loaded DTM picks the address, and each stored entry becomes active
            // exactly when it matches, ignoring case. For example, the result "A1" activates "a1"
            // and deactivates all other entries.
            LoadDtmAndExecute(container =>
            {
                returnValue = container.GetMatchingBusAddress(protocolId);
            });

            foreach (var busAddress in this.BusAddresses) {
                busAddress.IsActiveBusAddress = string.Equals(busAddress.BusAddressString, returnValue, StringComparison.InvariantCultureIgnoreCase);
            }

            // Only a non-empty result other than "-" is cached.
            if(!string.IsNullOrEmpty(returnValue) && !string.Equals(returnValue, "-") && this.DtmData is MelmeNix.Runtime.Data.DtmData) {
                (this.DtmData as MelmeNix.Runtime.Data.DtmData).CurrentBusAddressString = returnValue; 
            }

            return returnValue;
        }

        /// <summary>
        /// As DTM containes may be dynamically created after import of a topology and this dynamically creation will not be forwarded from the DTM container manager, 
        /// a method must be exist that does this!
        /// </summary>
        public void RegisterDtmListForDtmContainerEvents(Fdt1DtmContainer fdt1DtmContainer) {
            // Subscribes the list to the container's Events. Callers are StartNewDtm, OpenDTM with
            // initNew, and the import path after SaveDtm.
            this.DtmList.RegisterForDtmContainerEvents(fdt1DtmContainer.Events);
        }

        public override void RemoveAndDisposeDtm(bool force) {
            //Allow to remove unavailable/unavailable DTMs, even if the DtmContainer is not existing because of an exception an loading
            try {
                //Do this step in this method to avoid recreating of DTM if it could be loaded during the next call to remove DTM!
                string dtmId = this.DTMID;
                // A null holder means no container is held, and then only the base removal runs.
                var dtmContainerHolder = this.ContainerManager.TryGetDtmContainer(dtmId);
                
                if (dtmContainerHolder != null) {
                    //First of all: Find current used DTM container
                    Fdt1DtmContainer dtmContainer = (Fdt1DtmContainer)dtmContainerHolder.DtmContainer;
                    // The container is taken from the holder before the holder is disposed. The
                    // container then removes its DTM and the manager disposes the id.
                    dtmContainerHolder.Dispose();
                    dtmContainer.RemoveAndDisposeDtm(force);
                    this.ContainerManager.DisposeDtm(dtmId, force, false);
                }
            }
            catch (DTMNotInstalledException) {
                this.LogEvent(LogEventTypeEnum.warning, "Might removing a not installed DTM.");
                //Do not throw DTMNotInstalled, because the onworking or uninstalled dtm is allowed to be deleted!
            }
            catch (Exception) {
                // Other failures are rethrown unless force is set; whenever nothing is rethrown,
                // base.RemoveAndDisposeDtm still runs.
                if (!force) {
                    throw;
                }
            }

            base.RemoveAndDisposeDtm(force);
        }

        /// <summary>
        /// Virtual factory used by both OpenDTM overloads; an override can return a different
        /// Fdt1DtmProxy subtype.
        /// </summary>
        protected virtual Fdt1DtmProxy CreateDtmProxyCore() {
            return new Fdt1DtmProxy(this);
        }
        #endregion
    }

    /// <summary>
    /// Specialized proxy handling Module specific functionalities.
    /// </summary>
    internal class Fdt1DtmModuleProxy : Fdt1DtmProxy, IModuleProxy {
        /// <summary>
        /// Specialized proxy handling Module specific functionalities.
        /// </summary>
        public Fdt1DtmModuleProxy(BaseAspects baseAspects)
            : base(baseAspects) {
            //Empty
        }

        #region IModuleProxy Members

        /// <summary>
        /// These explicit IModuleProxy members forward to the inherited proxy members, and ModuleID
        /// is the proxy's DTMID.
        /// </summary>
        DTMParameterXml IModuleProxy.DTMParameters {
            get {
                return this.DTMParameters;
            }
            set {
                this.DTMParameters = value;
            }
        }

        string IModuleProxy.ModuleID {
            get {
                return this.DTMID;
            }
        }

        /// <summary>
        /// Channel flags and lists come straight from the base proxy on each get; nothing is
        /// cached.
        /// </summary>
        bool IModuleProxy.HasCommChannels {
            get {
                return this.HasCommChannels;
            }
        }

        ICommChannelProxyList IModuleProxy.CommChannels {
            get {
                return this.CommChannels;
            }
        }

        bool IModuleProxy.HasProcessChannels {
            get {
                return this.HasProcessChannels;
            }
        }

        IProcessChannelProxyList IModuleProxy.ProcessChannels {
            get {
                return this.ProcessChannels;
            }
        }

        #endregion

        /// <summary>
        /// The public Dispose does nothing, so disposing through the interface leaves the proxy
        /// intact.
        /// </summary>
        public override void Dispose() {
        }

        /// <summary>
        /// Actual disposal is done only through this internal path, which calls Dispose(true).
        /// </summary>
        internal virtual void InternalDispose() {
            this.Dispose(true);
        }
    }
}
