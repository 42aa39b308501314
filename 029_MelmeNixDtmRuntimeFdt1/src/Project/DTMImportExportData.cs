/*
 * Converts a DTM's identity, device type information, bus address and persisted state to FDT 1.2
 * project topology XML and back. Export either builds the device type element from the type-info
 * provider, or wraps the persistent bytes as a hex-encoded stream, custom block or property bag.
 * Import finds a "dtm" or "fdtDeviceType" element and fills the tag, ID and bus address from it
 * and its parent. It then decodes the dataset into DTMPersistentData and records which of the
 * three formats was found. All XPath queries share one lazily built namespace manager.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Project {
    using System;
    using System.Globalization;
    using System.IO;
    using System.Xml;
    using MelmeNix.DtmRuntime.Fdt1.Persistence;
    using MelmeNix.DtmRuntime.Fdt1.Resources;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Utilities.Fdt1;
    using Fdt.Dtm;

    internal sealed class DTMImportExportData {
        /// <summary>
        /// Chooses how DTMPersistentData is written by ExportDatasetToXML. An import sets it to the
        /// form that was read, so a later export writes the same form.
        /// </summary>
        public enum DTMExportFormatEnum {
            dtmImportExport,
            dtmPersistStream,
            dtmPersistPropertyBag
        }

        /// <summary>
        /// Raw persisted bytes of the DTM. The constructor may store null here, which makes
        /// ExportDatasetToXML return an empty string; the public setter refuses null.
        /// </summary>
        private byte[] _DTMPersistentData;
        /// <summary>
        /// Created on first use by createXmlNamespaceManager and then reused for every query and
        /// parsed document.
        /// </summary>
        private XmlNamespaceManager _XmlNamespaceManager;
        private ITypeInfoProviderFdt1 _DTMDeviceTypeInfo;
        private DTMExportFormatEnum _DTMExportFormat;
        private string _DeviceTAG;
        private string _DTMID;
        private BusAddress _BusAddress;
        /// <summary>
        /// Optional prepared version element; when set, export copies it instead of building
        /// FDTVersionInfo from the type info.
        /// </summary>
        private XmlNode _DtmInfoVersionInformationNode;
        /// <summary>
        /// Starts with no persistent data and the dtmImportExport format; ImportFromXML can fill
        /// both in later.
        /// </summary>
        public DTMImportExportData(ITypeInfoProvider dtmDeviceTypeInfo, string dtmID, string deviceTAG)
            : this(dtmDeviceTypeInfo, dtmID, deviceTAG, null, DTMExportFormatEnum.dtmImportExport) {
        }

        public DTMImportExportData(ITypeInfoProvider dtmDeviceTypeInfo, string dtmID, string deviceTAG, byte[] dtmPersistentData, DTMExportFormatEnum exportFormat) {
            // Only the FDT 1 provider interface is accepted; any other ITypeInfoProvider (or null)
            // fails here with an ArgumentException before any other field is set.
            setDTMDeviceTypeInfo(dtmDeviceTypeInfo as ITypeInfoProviderFdt1 ?? throw new ArgumentException("dtmDeviceTypeInfo", "Value should be an ITypeInfoProviderFdt1"));
            // Assigned to the field directly, so unlike the property setter a null array is
            // allowed.
            this._DTMPersistentData = dtmPersistentData;
            setDTMExportFormat(exportFormat);
            setDTMID(dtmID);
            setDeviceTAG(deviceTAG);
        }

        public ITypeInfoProviderFdt1 DTMDeviceTypeInfo {
            get {
                return this._DTMDeviceTypeInfo;
            }
        }

        void setDTMDeviceTypeInfo(ITypeInfoProviderFdt1 dtmDeviceTypeInfo) {
            this._DTMDeviceTypeInfo = dtmDeviceTypeInfo;
        }

        public byte[] DTMPersistentData {
            get {
                return this._DTMPersistentData;
            }

            set {
                if(value == null) {
                    throw new ArgumentNullException("DTMPersistentData", RuntimeFrameResources.ArgumentNullExceptionDtmPersistentDataValueShouldNotBeNull);
                }

                this._DTMPersistentData = value;
            }
        }

        public DTMExportFormatEnum DTMExportFormat {
            get {
                return this._DTMExportFormat;
            }
        }

        void setDTMExportFormat(DTMExportFormatEnum dtmExportFormat) {
            this._DTMExportFormat = dtmExportFormat;
        }

        public string DeviceTAG {
            get {
                return this._DeviceTAG;
            }
        }

        void setDeviceTAG(string deviceTAG) {
            this._DeviceTAG = deviceTAG;
        }

        public string DTMID {
            get {
                return this._DTMID;
            }
        }

        void setDTMID(string dtmID) {
            this._DTMID = dtmID;
        }

        public BusAddress BusAddress {
            get {
                return this._BusAddress;
            }

            set {
                this._BusAddress = value;
            }
        }

        internal XmlNode DtmInfoVersionInformationNode {
            get {
                return this._DtmInfoVersionInformationNode;
            }

            set {
                this._DtmInfoVersionInformationNode = value;
            }
        }

        /// <summary>
        /// Returns the single cached manager. The empty prefix and "pt" are bound to the same
        /// topology namespace, because XPath treats unprefixed names as having no namespace; the
        /// queries therefore always use "pt:".
        /// </summary>
        XmlNamespaceManager createXmlNamespaceManager() {
            // just create a namespaceManager once and reuse it to spare resources
            if(this._XmlNamespaceManager == null) {
                // Documents parsed for queries are built on this same NameTable, so their names
                // and the manager's prefixes share one table.
                NameTable nt = new NameTable();
                this._XmlNamespaceManager = new XmlNamespaceManager(nt);
                this._XmlNamespaceManager.AddNamespace(string.Empty, "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
                this._XmlNamespaceManager.AddNamespace("fdtCommon", FDT1Common.FDTCommonProjectTopologyNamespaceUri);
                this._XmlNamespaceManager.AddNamespace("fdtCategory", DTMTypeInformation.FDTNamespace);
                this._XmlNamespaceManager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");
                this._XmlNamespaceManager.AddNamespace("pt", "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
                this._XmlNamespaceManager.AddNamespace("fdtDtmInfo", "http://www.fdtgroup.org/SAAB/Common/FDT1.2/DtmInfo");
                this._XmlNamespaceManager.AddNamespace("fdt", FDTXmlDef.FdtUriV12);
            }

            return this._XmlNamespaceManager;
        }

        /// <summary>
        /// Returns only the "fdtDeviceType" or "fdtHostDeviceType" element, without the outer
        /// element that would carry dtmID and deviceTAG.
        /// </summary>
        public string ExportXtmNodeToXML() {
            XmlDocument xmlDoc = new XmlDocument();
            this.createXtmNode(xmlDoc, false);
            return xmlDoc.OuterXml;
        }

        /// <summary>
        /// Builds the dataset XML with a "dtm" root in the chosen format, copies that root into a
        /// fresh document and returns its InnerXml, i.e. only the inner data element without the
        /// "dtm" wrapper. For a persist stream of bytes {0x10, 0x20} the result is the
        /// dtmPersistStream element with value "1020".
        /// </summary>
        public string ExportDatasetToXML() {
            XmlDocument xmlDoc = new XmlDocument();
            if(this.DTMPersistentData != null) {
                string persitenceXml;
                switch(this.DTMExportFormat) {
                    case DTMImportExportData.DTMExportFormatEnum.dtmPersistStream:
                        persitenceXml = generatePersistStreamXml();
                        break;
                    case DTMImportExportData.DTMExportFormatEnum.dtmPersistPropertyBag:
                        persitenceXml = generatePersistPropertyBagXml();
                        break;
                    case DTMImportExportData.DTMExportFormatEnum.dtmImportExport:
                        persitenceXml = generateImportExportXml();
                        break;
                    default:
                        persitenceXml = string.Empty;
                        break;
                }

                XmlDocument xmlDocPersist = new XmlDocument(this.createXmlNamespaceManager().NameTable);
                xmlDocPersist.LoadXml(persitenceXml);
                // The generated text has exactly one "dtm" element, its root, so index 0 is that
                // root.
                XmlNode importedDatasetNode = xmlDocPersist.GetElementsByTagName("dtm")[0];
                XmlNode dsNode = xmlDoc.ImportNode(importedDatasetNode, true);
                xmlDoc.AppendChild(dsNode);

                XmlElement xmlEl = xmlDoc.DocumentElement;
                if(xmlEl != null) {
                    return xmlEl.InnerXml;
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Parses the text, takes the first "dtm" element in the category namespace anywhere in it,
        /// or failing that the first topology "fdtDeviceType", and imports tag, bus address and
        /// dataset from it. dtmID and deviceTAG given to the constructor are kept; only empty ones
        /// are filled from the XML. If neither element exists nothing is imported, and the call
        /// succeeds only when a tag was already set.
        /// </summary>
        public void ImportFromXML(string xml, IBaseAspects parentAspect) {
            XmlDocument xmlDoc = new XmlDocument(this.createXmlNamespaceManager().NameTable);
            // Parsing happens outside the try, so malformed text surfaces as the XmlException from
            // LoadXml itself.
            xmlDoc.LoadXml(xml);

            try {
                // The "dtm" element in the category namespace marks data saved as a persist
                // stream, which carries no bus address; the "fdtDeviceType" element is the fallback
                // and is the only path that reads bus information.
                XmlNode dtmDataNode = xmlDoc.SelectSingleNode("//fdtCategory:dtm", this.createXmlNamespaceManager());
                if(dtmDataNode != null) {
                    this.checkAndSetDataFromDtmNode(dtmDataNode, xml, true, parentAspect);
                } else {
                    dtmDataNode = xmlDoc.SelectSingleNode("//pt:fdtDeviceType", this.createXmlNamespaceManager());
                    if(dtmDataNode != null) {
                        this.checkAndSetDataFromDtmNode(dtmDataNode, xml, false, parentAspect);
                    }
                }

                // The host element around the data node carries the identity attributes;
                // GetAttribute returns an empty string for a missing attribute, so a missing dtmID
                // leaves DTMID empty.
                if(dtmDataNode != null) {
                    if(dtmDataNode.ParentNode is XmlElement xmlHostDtmNode) {
                        if(string.IsNullOrEmpty(this.DTMID)) {
                            this.setDTMID(xmlHostDtmNode.GetAttribute("dtmID"));
                        }

                        if(string.IsNullOrEmpty(this.DeviceTAG)) {
                            this.setDeviceTAG(xmlHostDtmNode.GetAttribute("deviceTAG"));
                        }
                    }
                }

                if(string.IsNullOrEmpty(this.DeviceTAG)) {
                    throw new InvalidXMLException(null, DtmImportExportDataResources.InvalidXmlExceptionNoTagDefined);
                }

                if(this.DTMDeviceTypeInfo == null) {
                    throw new InvalidXMLException(null, DtmImportExportDataResources.InvalidXmlExceptionNoValidDeviceTypeInformationDefined);
                }
            } catch(Exception ex) {
                if(ex is XmlException) {
                    throw;
                }

                throw new InvalidXMLException(null, DtmImportExportDataResources.InvalidXmlExceptionNoValidXmlAccordingFdtTopologyImportExportSchema, ex);
            }
        }

        // convert a byte-array to an xml-hexstring
        private static string convertByteArrayToHexString(byte[] byteArray) {
            using(MemoryStream memoryStream = new MemoryStream())
            using(XmlTextWriter xmlWriter = new XmlTextWriter(memoryStream, System.Text.Encoding.ASCII)) {
                xmlWriter.WriteBinHex(byteArray, 0, byteArray.Length);
                xmlWriter.Flush();

                // ASCII is safe to decode back here because binhex output contains only hex digit
                // characters.
                return System.Text.Encoding.ASCII.GetString(memoryStream.ToArray());
            }
        }

        // convert xml - hexstring to byte - array
        private static byte[] convertHexStringToByteArray(string hexString) {
            hexString = hexString.Replace(" ", string.Empty); // remove spaces
            byte[] retArray = new byte[hexString.Length / 2];
            for(int i = 0; i < retArray.Length; ++i) {
                string hexbytestring = hexString.Substring(i * 2, 2);
                retArray[i] = byte.Parse(hexbytestring, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            }

            return retArray;
        }

        /// <summary>
        /// Builds the topology element for this DTM and appends it as the root of the given
        /// document, so the document must not already have a root element. Host components use
        /// "fch" and "fdtHostDeviceType", other DTMs "device" and "fdtDeviceType". With addDtmID
        /// the outer element carries dtmID and deviceTAG and wraps the type element; otherwise the
        /// type element alone is returned.
        /// </summary>
        XmlNode createXtmNode(XmlDocument xmlDocument, bool addDtmID) {
            bool isFchNode = this._DTMDeviceTypeInfo.DTMType == DtmCategory.HostComponent;

            string elementName = isFchNode ? "fch" : "device";

            XmlElement deviceNode;
            XmlElement dtmNode;
            if(addDtmID) {
                deviceNode = xmlDocument.CreateElement(elementName, "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
                deviceNode.SetAttribute("dtmID", this.DTMID);
                deviceNode.SetAttribute("deviceTAG", this.DeviceTAG);
                elementName = isFchNode ? "fdtHostDeviceType" : "fdtDeviceType";
                // now we have to create the dtmNode for the deviceTypeInfos
                dtmNode = xmlDocument.CreateElement(elementName, "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
                deviceNode.AppendChild(dtmNode);
            } else {
                elementName = isFchNode ? "fdtHostDeviceType" : "fdtDeviceType";
                deviceNode = xmlDocument.CreateElement(elementName, "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
                dtmNode = deviceNode;
            }

            // Children are appended in this order: FDTInfo, version info, device type, bus info,
            // then StatusInfoXTMZero.
            this.createDtmVersionInformationNode(dtmNode);
            this.createDtmDeviceTypeInformationNode(dtmNode);
            this.createDtmBusAddressInformationNode(dtmNode);
            this.createFdtXtmZeroStatusNode(dtmNode);

            xmlDocument.AppendChild(deviceNode);
            return deviceNode;
        }

        /// <summary>
        /// Writes the supported FDT version as four attributes, formatted with the invariant
        /// culture so they never depend on the machine's locale.
        /// </summary>
        void createDtmVersionInformationNode(XmlNode parentDtmNode) {
            // <FDTInfo>
            XmlElement fdtInfoElement = parentDtmNode.OwnerDocument.CreateElement("fdtCommon", "FDTInfo", FDT1Common.FDTCommonProjectTopologyNamespaceUri);
            FDTVersion supportedFDTVersion = this._DTMDeviceTypeInfo.SupportedFDTVersion;
            fdtInfoElement.SetAttribute("Major", supportedFDTVersion.Major.ToString(CultureInfo.InvariantCulture));
            fdtInfoElement.SetAttribute("Minor", supportedFDTVersion.Minor.ToString(CultureInfo.InvariantCulture));
            fdtInfoElement.SetAttribute("Release", supportedFDTVersion.Release.ToString(CultureInfo.InvariantCulture));
            fdtInfoElement.SetAttribute("Build", supportedFDTVersion.Build.ToString(CultureInfo.InvariantCulture));
            parentDtmNode.AppendChild(fdtInfoElement);
            // <FDTInfo> ENDS
        }

        /// <summary>
        /// Appends the DTM's own version element, copied from DtmInfoVersionInformationNode when
        /// set and otherwise built from the type info. It then appends a copy of the device type
        /// element parsed out of XmlDeviceTypeInfo.
        /// </summary>
        void createDtmDeviceTypeInformationNode(XmlNode parentDtmNode) {
            // First we add version information aout DTM itself.
            if(this.DtmInfoVersionInformationNode != null) {
                // ImportNode with deep copy is needed because the stored node belongs to another
                // document and cannot be appended directly.
                XmlNode dtmVersionNode = parentDtmNode.OwnerDocument.ImportNode(this.DtmInfoVersionInformationNode, true);
                parentDtmNode.AppendChild(dtmVersionNode);
            } else {

                // <FDTVersionInfo>
                XmlElement dtmVersionInfoElement = parentDtmNode.OwnerDocument.CreateElement("fdtCategory", "FDTVersionInfo", DTMTypeInformation.FDTNamespace);
                dtmVersionInfoElement.SetAttribute("Name", this._DTMDeviceTypeInfo.Name);
                dtmVersionInfoElement.SetAttribute("Vendor", this._DTMDeviceTypeInfo.Vendor);
                dtmVersionInfoElement.SetAttribute("Version", this._DTMDeviceTypeInfo.Version);
                dtmVersionInfoElement.SetAttribute("Date", this._DTMDeviceTypeInfo.Date);
                parentDtmNode.AppendChild(dtmVersionInfoElement);
                // </FDTVersionInfo>
            }

            // Then we store devicetype info.
            XmlDocument deviceTypeInfoXmlDoc = new XmlDocument();
            // Parsed into a separate document, so the selected element must also be imported
            // before it can be appended below.
            deviceTypeInfoXmlDoc.LoadXml(this.DTMDeviceTypeInfo.XmlDeviceTypeInfo);

            // Host components look up "fdtHostDeviceType" in the common topology namespace, all
            // others the "DtmDeviceType" their type information is read from.
            XmlNode fdtDeviceType = this._DTMDeviceTypeInfo.DTMType == DtmCategory.HostComponent
                    ? deviceTypeInfoXmlDoc.GetElementsByTagName("fdtHostDeviceType", FDT1Common.FDTCommonProjectTopologyNamespaceUri)[0]
                    : deviceTypeInfoXmlDoc.GetElementsByTagName("DtmDeviceType", DeviceTypeFdt1.GetNamespace(this._DTMDeviceTypeInfo.SupportedFDTVersion))[0];

            XmlNode importedFdtDeviceType = parentDtmNode.OwnerDocument.ImportNode(fdtDeviceType, true);
            parentDtmNode.AppendChild(importedFdtDeviceType);
        }

        /// <summary>
        /// Adds a busInfo element only for non-host DTMs whose BusAddress is set and has non-empty
        /// BusInformationXml; in every other case nothing is added.
        /// </summary>
        void createDtmBusAddressInformationNode(XmlNode parentDtmNode) {
            if(this._DTMDeviceTypeInfo.DTMType == DtmCategory.HostComponent) {
                return;
            }

            if(this.BusAddress == null || string.IsNullOrEmpty(this._BusAddress.BusInformationXml)) {
                return;
            }

            string busInfoXml = XmlFunctions.CreateBusInformationXml(this._BusAddress);
            XmlDocument busInfoXmlDoc = new XmlDocument(this.createXmlNamespaceManager().NameTable);
            busInfoXmlDoc.LoadXml(busInfoXml);

            // The first topology "busInfo" anywhere in the generated bus XML is the one copied
            // into the output.
            XmlNode xmlBusInfoNode = busInfoXmlDoc.SelectSingleNode("//pt:busInfo", this.createXmlNamespaceManager());
            XmlNode importedXmlBusInfoNode = parentDtmNode.OwnerDocument.ImportNode(xmlBusInfoNode, true);
            parentDtmNode.AppendChild(importedXmlBusInfoNode);
        }

        /// <summary>
        /// Records the provider's DtmProgId as the CommDTMProgId attribute of a StatusInfoXTMZero
        /// element.
        /// </summary>
        void createFdtXtmZeroStatusNode(XmlNode parentDtmNode) {
            // <StatusInfoXTMZero>
            XmlElement statusInfoXMTElem = parentDtmNode.OwnerDocument.CreateElement("StatusInfoXTMZero", "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
            statusInfoXMTElem.SetAttribute("CommDTMProgId", this._DTMDeviceTypeInfo.DtmProgId);
            parentDtmNode.AppendChild(statusInfoXMTElem);
            // </StatusInfoXTMZero>
        }

        // helper functions to extract data from the xml
        void checkAndSetDataFromDtmNode(XmlNode dtmDataNode, string xml, bool importPropertiesFromPersistentStreamData, IBaseAspects parentAspect) {
            // node is typically "dtm" or "fdtDeviceType"
            if(string.IsNullOrEmpty(this.DeviceTAG) == true) {
                // The tag attribute is read from the parent of the data node, the same element
                // that holds dtmID and the Dataset.
                XmlAttribute deviceTagAttr = dtmDataNode.ParentNode.Attributes["deviceTAG"];
                if(deviceTagAttr != null) {
                    this.setDeviceTAG(deviceTagAttr.Value);
                }

                if(string.IsNullOrEmpty(this.DeviceTAG)) {
                    throw new InvalidXMLException(null, DtmImportExportDataResources.InvalidXmlExceptionNoTagDefined);
                }
            }

            this.BusAddress = this.createBusAddress(dtmDataNode, importPropertiesFromPersistentStreamData);
            this.importPersistInfo(dtmDataNode.ParentNode, xml);
        }

        /// <summary>
        /// Returns null when the data came from a persist stream or no bus address can be read;
        /// otherwise the first address from the data node's direct "busInfo" children. Deeper
        /// busInfo elements are not searched because the path is relative.
        /// </summary>
        BusAddress createBusAddress(XmlNode dtmDataNode, bool importPropertiesFromPersistentStreamData) {
            if(importPropertiesFromPersistentStreamData == true) {
                return null;
            }

            BusAddress[] busAddresses = XmlFunctions.GetBusAddressesFromBusInformationNode(dtmDataNode.SelectNodes("pt:busInfo", this.createXmlNamespaceManager()), this.createXmlNamespaceManager());
            if(busAddresses.Length == 0) {
                return null;
            }

            return busAddresses[0];
        }

        /// <summary>
        /// Looks for the dataset element in the fdt namespace directly under the given node;
        /// without it, or when it contains only comments, nothing is imported and DTMPersistentData
        /// is unchanged.
        /// </summary>
        void importPersistInfo(XmlNode parentOfPersistDataNode, string xml) {
            XmlNode persistdataNode = parentOfPersistDataNode.SelectSingleNode("fdt:" + FDTXmlDef.DtmDataset, this.createXmlNamespaceManager());
            if(persistdataNode == null) {
                return;
            }

            XmlNode persistInfoNode = persistdataNode.FirstChild;
            while(persistInfoNode is XmlComment) {
                persistInfoNode = persistInfoNode.NextSibling;
            }

            if(persistInfoNode == null) {
                return;
            }

            // The first non-comment child is compared by its qualified name; any name other than
            // the two persist forms is imported as custom import/export data.
            switch(persistInfoNode.Name) {
                case "dtmPersistStream":
                    this.importDtmPersistStreamData(xml);
                    break;
                case "dtmPersistPropertyBag":
                    this.importDtmPersistPropertyBagData(xml);
                    break;
                default:
                    this.importDtmImportExportData(xml);
                    break;
            }
        }

        void importDtmPersistStreamData(string xml) {
            XmlDocument xmlDoc = new XmlDocument(this.createXmlNamespaceManager().NameTable);
            xmlDoc.LoadXml(xml);
            // The whole XML is parsed again and searched from the document root, not from the node
            // found above, so the first matching stream anywhere in the document is used. Host
            // components keep their data under fdtHostDeviceSpecific/fdtSpecificData, devices
            // in the dtmPersistStream of the dataset.
            string xpathQuery = this._DTMDeviceTypeInfo.DTMType == DtmCategory.HostComponent ? "//fdtHostDeviceSpecific/fdtSpecificData/dtmPersistStream/stream" : "//pt:dtmPersistStream";

            XmlNode dtmPersistStreamNode = xmlDoc.SelectSingleNode(xpathQuery, this.createXmlNamespaceManager());
            // The stream's bytes are the "value" attribute in hex, decoded by
            // convertHexStringToByteArray.
            string encodedImportDataPersistStream = dtmPersistStreamNode.Attributes["value"].Value;

            this.DTMPersistentData = convertHexStringToByteArray(encodedImportDataPersistStream);
            // Recording the format makes a later ExportDatasetToXML write the data back as a
            // persist stream.
            this.setDTMExportFormat(DTMExportFormatEnum.dtmPersistStream);
        }

        /// <summary>
        /// Rebuilds a property bag from the XML and stores its binary buffer as the persistent
        /// data. Each property supplies a name, a decimal variant type number such as "8" and a hex
        /// value. When no property matches, the buffer of an empty bag is stored.
        /// </summary>
        void importDtmPersistPropertyBagData(string xml) {
            XmlDocument xmlDoc = new XmlDocument(this.createXmlNamespaceManager().NameTable);
            xmlDoc.LoadXml(xml);
            // As with the stream, the search starts at the document root, host components reading
            // from fdtHostDeviceSpecific/fdtSpecificData.
            string xpathQuery = this._DTMDeviceTypeInfo.DTMType == DtmCategory.HostComponent ? "//fdtHostDeviceSpecific/fdtSpecificData/dtmPersistPropertyBag/property" : "//pt:dtmPersistPropertyBag/pt:property";

            UComPropertyBagImpl persistBag = new UComPropertyBagImpl();
            XmlNodeList persistedProps = xmlDoc.SelectNodes(xpathQuery, this.createXmlNamespaceManager());
            if(persistedProps != null && persistedProps.Count > 0) {
                foreach(XmlNode node in persistedProps) {
                    string propName = node.Attributes["name"].Value;
                    // Parsed with the invariant culture, matching generatePersistPropertyBagXml,
                    // which writes VariantType the same way.
                    ushort propType = ushort.Parse(node.Attributes["type"].Value, CultureInfo.InvariantCulture);
                    byte[] propValue = convertHexStringToByteArray(node.Attributes["value"].Value);
                    persistBag.ImportNewProperty(propValue, propName, propType);
                }
            }


            this.DTMPersistentData = persistBag.Buffer;
            this.setDTMExportFormat(DTMExportFormatEnum.dtmPersistPropertyBag);
        }

        /// <summary>
        /// Reads the "value" attribute of the first dtmPersistCustom element in the document (for
        /// host components the "any" element under fdtHostDeviceSpecific/fdtSpecificData) as hex
        /// bytes and marks the format as dtmImportExport.
        /// </summary>
        void importDtmImportExportData(string xml) {
            XmlDocument xmlDoc = new XmlDocument(this.createXmlNamespaceManager().NameTable);
            xmlDoc.LoadXml(xml);

            string xpathQuery = this._DTMDeviceTypeInfo.DTMType == DtmCategory.HostComponent ? "//fdtHostDeviceSpecific/fdtSpecificData/dtmPersistCustom/any" : "//pt:dtmPersistCustom";
            XmlNode dtmPersistCustomNode = xmlDoc.SelectSingleNode(xpathQuery, this.createXmlNamespaceManager());
            string encodedImportDataPersistCustom = dtmPersistCustomNode.Attributes["value"].Value;
            this.DTMPersistentData = convertHexStringToByteArray(encodedImportDataPersistCustom);
            this.setDTMExportFormat(DTMExportFormatEnum.dtmImportExport);
        }

        /// <summary>
        /// Stream and custom data differ only in the element name holding the hex value, so both
        /// share generateDataWithTopLevelElement.
        /// </summary>
        string generatePersistStreamXml() {
            return this.generateDataWithTopLevelElement(true);
        }

        string generateImportExportXml() {
            return this.generateDataWithTopLevelElement(false);
        }

        /// <summary>
        /// Decodes DTMPersistentData as a property bag and writes each property as a "property"
        /// element with name, hex value and decimal variant type. These are the same three
        /// attributes importDtmPersistPropertyBagData reads back. The bag element sits inside a
        /// "dtm" root carrying dtmID.
        /// </summary>
        string generatePersistPropertyBagXml() {
            XmlDocument doc = new XmlDocument();
            XmlElement persistPropertyBagElement = doc.CreateElement("dtmPersistPropertyBag", "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
            this.createDataSetElement(doc).AppendChild(persistPropertyBagElement);
            UComPropertyBagImpl propBag = new UComPropertyBagImpl(this.DTMPersistentData);
            for(int i = 0; i < propBag.PropertyCount; ++i) {
                UComProperty prop = propBag.GetProperty(i);
                string propValueString = convertByteArrayToHexString(prop.ValueBin);
                XmlElement propertyElement = doc.CreateElement("property", "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
                propertyElement.SetAttribute("name", prop.Name);
                propertyElement.SetAttribute("value", propValueString);
                propertyElement.SetAttribute("type", prop.VariantType.ToString(CultureInfo.InvariantCulture));
                persistPropertyBagElement.AppendChild(propertyElement);
            }

            return doc.OuterXml;
        }

        /// <summary>
        /// Hex-encodes all persistent bytes into the "value" attribute of one dtmPersistStream or
        /// dtmPersistCustom element under a "dtm" root.
        /// </summary>
        string generateDataWithTopLevelElement(bool isDtmPersistStream) {
            string encodedPersistStreamData = convertByteArrayToHexString(this.DTMPersistentData);
            XmlDocument doc = new XmlDocument();
            XmlElement dataElement = doc.CreateElement(isDtmPersistStream ? "dtmPersistStream" : "dtmPersistCustom", "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
            dataElement.SetAttribute("value", encodedPersistStreamData);
            XmlElement dataSetElement = createDataSetElement(doc);
            dataSetElement.AppendChild(dataElement);
            return doc.OuterXml;
        }

        /// <summary>
        /// Appends the "dtm" element as the document root, so it can be called only once per
        /// document and must come before anything else is added at the top level.
        /// </summary>
        XmlElement createDataSetElement(XmlDocument doc) {
            XmlElement dataSetElement = doc.CreateElement("dtm", "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
            dataSetElement.SetAttribute("dtmID", this.DTMID);
            doc.AppendChild(dataSetElement);
            return dataSetElement;
        }
    }
}
