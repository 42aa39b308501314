namespace MelmeNix.Runtime
{
    using System;
    using System.Globalization;
    using Microsoft.Win32;
    using System.IO;
    using System.Text;
    using System.Xml;
    using MelmeNix.Runtime.Resources;
    using MelmeNix.Runtime.Exceptions;

    /// <summary>
    /// Data object for exporting and importing DTM data from xml files.
    /// </summary>
    internal sealed class DTMImportExportData
    {
        #region "Enumerations"

        /// <summary>
        /// Specifies to which persistence format the stream of the DTM refers.
        /// </summary>
        public enum DTMExportFormatEnum
        {
            /// <summary>
            /// The stream holds data in import/export format.
            /// </summary>
            dtmImportExport = 0,

            /// <summary>
            /// The data type of the stream is IDtmPersistStream.
            /// </summary>
            dtmPersistStream = 1,

            /// <summary>
            /// The data type of the stream is IDtmPersistPropertyBag.
            /// </summary>
            dtmPersistPropertyBag = 2,
        }
        #endregion

        #region "Fields"

        /// <summary>
        /// Persistent data as stream.
        /// </summary>
        private byte[] _dtmPersistentData;

        /// <summary>
        /// The XmlNamespaceManager of a reader that is moved to the DTM xml-Node
        /// </summary>
        private XmlNamespaceManager _namespaceManager;
        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="DTMImportExportData"/> class.
        /// </summary>
        public DTMImportExportData()
            : this(null, string.Empty, string.Empty, null, DTMExportFormatEnum.dtmPersistStream)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DTMImportExportData"/> class.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The fdt device type information of the dtm, if known</param>
        /// <param name="dtmId">The Id of the dtm if known</param>
        /// <param name="deviceTag">The Tag of the device associated with the DTM if known</param>
        public DTMImportExportData(TypeInfoProvider dtmDeviceTypeInfo, string dtmId, string deviceTag)
            : this(dtmDeviceTypeInfo, dtmId, deviceTag, null, DTMExportFormatEnum.dtmImportExport)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DTMImportExportData"/> class.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The fdt device type information of the dtm, if known</param>
        /// <param name="dtmId">The Id of the dtm if known</param>
        /// <param name="deviceTag">The Tag of the device associated with the DTM if known</param>
        /// <param name="dtmPersistentData">The byte array form to store, if known</param>
        /// <param name="dtmExportFormat">The format to export the value</param>
        public DTMImportExportData(
            TypeInfoProvider dtmDeviceTypeInfo,
            string dtmId,
            string deviceTag,
            byte[] dtmPersistentData,
            DTMExportFormatEnum dtmExportFormat)
        {
            DTMDeviceTypeInfo = dtmDeviceTypeInfo as Fdt12xTypeInfoProvider;
            _dtmPersistentData = dtmPersistentData;
            DTMExportFormat = dtmExportFormat;
            DTMID = dtmId;
            DeviceTAG = deviceTag;
        }

        /// <summary>
        /// Gets the type of the DTM device.
        /// </summary>
        /// <value>The type of the DTM device.</value>
        public Fdt12xTypeInfoProvider DTMDeviceTypeInfo
        {
            get; private set;
        }

        /// <summary>
        /// Gets or sets the Data of the DTM as Stream.
        /// </summary>
        /// <value>The DTM persistent data.</value>
        public byte[] DTMPersistentData
        {
            get { return _dtmPersistentData; }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value", RuntimeFrameResources.ArgumentNullExceptionDtmPersistentDataValueShouldNotBeNull);
                }

                _dtmPersistentData = value;
            }
        }

        /// <summary>
        /// Gets  the export format of DTM persistent data.
        /// </summary>
        /// <value>The DTM export format.</value>
        public DTMExportFormatEnum DTMExportFormat
        {
            get; private set;
        }

        /// <summary>
        /// Gets the Tag of the device associated with the DTM
        /// </summary>
        /// <value>The device TAG.</value>
        public string DeviceTAG
        {
            get; private set;
        }

        /// <summary>
        /// Gets the Id of the DTM
        /// </summary>
        /// <value>The DTMID.</value>
        public string DTMID 
        {
            get; private set;
        }

        /// <summary>
        /// Gets or sets the bus address.
        /// </summary>
        /// <value>The bus address.</value>
        public BusAddress BusAddress
        {
            get; set;
        }

        /// <summary>
        /// Gets or sets the dtm information version information node.
        /// </summary>
        /// <value>The dtm information version information node.</value>
        internal XmlNode DtmInfoVersionInformationNode { get; set; }

        /// <summary>
        /// Gets the XmlNamespaceManger
        /// </summary>
        private XmlNamespaceManager NamespaceManager
        {
            get
            {
                if (_namespaceManager == null)
                {
                    NameTable nt = new NameTable();
                    _namespaceManager = new XmlNamespaceManager(nt);

                    _namespaceManager.AddNamespace(string.Empty, "x-schema:FDTTopologyImportExportSchema.xml");
                    _namespaceManager.AddNamespace("dtmInfo", "x-schema:DTMInformationSchema.xml");
                    _namespaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
                    _namespaceManager.AddNamespace("btm", "x-schema:BtmInformationSchema.xml");
                    _namespaceManager.AddNamespace("default", "x-schema:FDTTopologyImportExportSchema.xml");
                    _namespaceManager.AddNamespace("dtmParam", "x-schema:DTMParameterSchema.xml");
                }

                return _namespaceManager;
            }
        }

        /// <summary>
        /// Exports the specified DTM data as Xml snippet
        /// </summary>
        /// <returns>
        /// The DTM as Xml
        /// </returns>
        public string ExportToXML()
        {
            var document = new XmlDocument();
            var dtmNode = CreateXtmNode(document, true);

            string resultXml;
            if (DTMPersistentData != null)
            {
                // 1. create a new XmlDocument including and Containing the Dataset
                // 2. import the Dataset-Node as new-node into the current Document.
                // 3. Append the new Node to the dtmNode
                string dataset;
                switch (DTMExportFormat)
                {
                    case DTMExportFormatEnum.dtmPersistStream:
                        dataset = ExportToStreamXml();
                        break;
                    case DTMExportFormatEnum.dtmPersistPropertyBag:
                        dataset = ExportToPropertyBagXml();
                        break;
                    case DTMExportFormatEnum.dtmImportExport:
                        dataset = ExportToImportExportXml();
                        break;
                    default:
                        dataset = string.Empty;
                        break;
                }

                var datasetDoc = new XmlDocument(NamespaceManager.NameTable);
                datasetDoc.LoadXml(dataset);

                var datasetNode = datasetDoc.GetElementsByTagName("Dataset")[0];
                var importedDatasetNode = document.ImportNode(datasetNode, true);
                dtmNode.AppendChild(importedDatasetNode);
            }

            resultXml = document.OuterXml;
            return resultXml;
        }

        /// <summary>
        /// Exports the specified DTM data as Xml snippet
        /// </summary>
        /// <returns>
        /// The DTM as Xml
        /// </returns>
        public string ExportXtmNodeToXML()
        {
            var document = new XmlDocument();
            CreateXtmNode(document, false);

            var resultXml = document.OuterXml;
            return resultXml;
        }

        /// <summary>
        /// Exports the specified data set as Xml snippet
        /// </summary>
        /// <returns>
        /// The DTM as Xml
        /// </returns>
        public string ExportDatasetToXML()
        {
            var document = new XmlDocument();
            if (DTMPersistentData != null)
            {
                // 1. create a new XmlDocument including and Containing the Dataset
                // 2. import the Dataset-Node as new-node into the current Document.
                // 3. Append the new Node to the dtmNode
                string dataset;
                switch (DTMExportFormat)
                {
                    case DTMExportFormatEnum.dtmPersistStream:
                        dataset = ExportToStreamXml();
                        break;
                    case DTMExportFormatEnum.dtmPersistPropertyBag:
                        dataset = ExportToPropertyBagXml();
                        break;
                    case DTMExportFormatEnum.dtmImportExport:
                        dataset = ExportToImportExportXml();
                        break;
                    default:
                        dataset = string.Empty;
                        break;
                }

                var datasetDoc = new XmlDocument(NamespaceManager.NameTable);
                datasetDoc.LoadXml(dataset);

                var datasetNode = datasetDoc.GetElementsByTagName("Dataset")[0];
                var importedDatasetNode = document.ImportNode(datasetNode, true);
                document.AppendChild(importedDatasetNode);
                XmlElement docElement = document.DocumentElement;
                if (docElement != null)
                {
                    return docElement.InnerXml;
                }
            }

            return string.Empty;
        }
        
        /// <summary>
        /// Imports the Data of the DTM from the XmlNode
        /// </summary>
        /// <param name="dtmNodeXml">The DTM Information as XmlNode, e.g. <![CDATA[<DTMNode productTag="TestTag"><ProgId progId="Test.Test.1"/>...</DTMNode>]]></param>
        /// <param name="baseAspects">The base Aspects. Will be used in case of errors to specify the error source.</param>
        /// <exception cref="InvalidXMLException">If the given Xml is not conform to the FdtTopologyImportExportSchema.</exception>
        public void ImportFromXML(string dtmNodeXml, BaseAspects baseAspects)
        {
            var document = new XmlDocument(NamespaceManager.NameTable);
            document.XmlResolver = null;
            document.LoadXml(dtmNodeXml);

            // Es gibt zwei unterschiedliche Knoten. "DTMNode" enthält die Informationen zu einem DTM.
            // "BTMNode" enthält die Informationen zu einem BTM (Block)

            try
            {
                // Checken, ob es ein Block ist.
                XmlNode dtmInfoNode = document.SelectSingleNode("./default:BTMNode/default:BTM", NamespaceManager);
                if (dtmInfoNode != null)
                {
                    Import(dtmInfoNode, dtmNodeXml, true, baseAspects);
                }
                else
                {
                    // Falls es kein BTMNode ist, dann elementweise testen. 
                    // Laut OLE-Schema betrifft es ein DTM.
                    dtmInfoNode = document.SelectSingleNode("./default:DTMNode/default:DTM", NamespaceManager);
                    if (dtmInfoNode != null)
                    {
                        Import(dtmInfoNode, dtmNodeXml, false, baseAspects);
                    }
                }

                if (dtmInfoNode != null)
                {
                    var parentElement = dtmInfoNode.ParentNode as XmlElement;
                    if (parentElement != null)
                    {
                        if (string.IsNullOrEmpty(DTMID))
                        {
                            DTMID = parentElement.GetAttribute("identifier");
                        }

                        if (string.IsNullOrEmpty(DeviceTAG))
                        {
                            DeviceTAG = parentElement.GetAttribute("label");
                        }
                    }
                }

                // checks are performed here rather than in Import so that this method can be called from other ImportFromXXX
                // methods without unexpected exceptions being thrown.
                if (string.IsNullOrEmpty(DeviceTAG))
                {
                    throw new InvalidXMLException(null, DTMImportExportDataResources.InvalidXmlExceptionNoTagDefined);
                }

                if (DTMDeviceTypeInfo == null)
                {
                    throw new InvalidXMLException(null, DTMImportExportDataResources.InvalidXmlExceptionNoValidDeviceTypeInformationDefined);
                }
            }
            catch (Exception e)
            {
                if (e is XmlException)
                {
                    throw;
                }
                throw new InvalidXMLException(null, DTMImportExportDataResources.InvalidXmlExceptionNoValidXmlAccordingFdtTopologyImportExportSchema, e);
            }
        }

        /// <summary>
        /// Convert the given Byte-Array in an A string which represents a OS 8-Bit-Hex notation
        /// </summary>
        /// <param name="bytes">A single dimensional array of bytes</param>
        /// <returns>A string which represents a OS 8-Bit-Hex notation</returns>
        private static string ByteArrayToBinHex(byte[] bytes)
        {
            var stream = new MemoryStream();

            using (var writer = new XmlTextWriter(stream, Encoding.ASCII))
            {
                writer.WriteBinHex(bytes, 0, bytes.Length);
                writer.Flush();
            }

            return Encoding.ASCII.GetString(stream.ToArray());
        }

        /// <summary>
        /// Converts a string in OS 8-Bit-Hex notation into a byte array.
        /// </summary>
        /// <param name="binhex">A string which contains the OS 8-Bit-Hex notation.</param>
        /// <returns>A byte array representing the OS 8-Bit-Hex notation.</returns>
        private static byte[] BinHexToByteArray(string binhex)
        {
            binhex = binhex.Replace("\n", string.Empty);
            var bytes = new byte[binhex.Length / 2];

            for (int i = 0; i < bytes.Length; i++)
            {
                string hexString = binhex.Substring(i * 2, 2);
                bytes[i] = byte.Parse(hexString, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            }

            return bytes;
        }

        /// <summary>
        /// Creates the XTM node as xml node.
        /// </summary>
        /// <param name="document">The document.</param>
        /// <param name="withXtmNode">if set to <c>true</c> [with XTM node].</param>
        /// <returns>The created xml XTM node.</returns>
        private XmlNode CreateXtmNode(XmlDocument document, bool withXtmNode)
        {
            var isBlock = DTMDeviceTypeInfo.DTMType == Fdt.Dtm.DtmCategory.Block;
            var dtmnodeName = isBlock ? "BTMNode" : "DTMNode";
            XmlElement dtmNode;
            XmlElement dtm;
            if (withXtmNode)
            {
                dtmNode = document.CreateElement(dtmnodeName, "x-schema:FDTTopologyImportExportSchema.xml");
                dtmNode.SetAttribute("identifier", DTMID);
                dtmNode.SetAttribute("label", DeviceTAG);

                dtmnodeName = isBlock ? "BTM" : "DTM";
                dtm = document.CreateElement(dtmnodeName, "x-schema:FDTTopologyImportExportSchema.xml");
                dtmNode.AppendChild(dtm);
            }
            else
            {
                dtmnodeName = isBlock ? "BTM" : "DTM";
                dtmNode = document.CreateElement(dtmnodeName, "x-schema:FDTTopologyImportExportSchema.xml");
                dtm = dtmNode;
            }

            CreateFdtVersionNode(dtm);
            CreateDtmInfoVersionInformationNode(dtm);
            CreateXtmDeviceTypeNode(dtm);
            CreateBusInformationNode(dtm);
            CreateProgIdNode(dtm);

            document.AppendChild(dtmNode);
            return dtmNode;
        }

        /// <summary>
        /// Creates the fdt version node as xml node.
        /// </summary>
        /// <param name="parentNode">The parent node.</param>
        private void CreateFdtVersionNode(XmlNode parentNode)
        {
            var node = parentNode.OwnerDocument.CreateElement("dtmInfo", "FDTVersion", "x-schema:DTMInformationSchema.xml");

            FDTVersion version = DTMDeviceTypeInfo.SupportedFDTVersion;
            node.SetAttribute("major", version.Major.ToString(CultureInfo.InvariantCulture));
            node.SetAttribute("minor", version.Minor.ToString(CultureInfo.InvariantCulture));
            node.SetAttribute("release", version.Release.ToString(CultureInfo.InvariantCulture));
            node.SetAttribute("build", version.Build.ToString(CultureInfo.InvariantCulture));

            parentNode.AppendChild(node);
        }
        
        /// <summary>
        /// Creates the DTM information version information node as xml node.
        /// </summary>
        /// <param name="parentNode">The parent node.</param>
        private void CreateDtmInfoVersionInformationNode(XmlNode parentNode)
        {
            if (DtmInfoVersionInformationNode != null)
            {
                XmlNode importedNode = parentNode.OwnerDocument.ImportNode(DtmInfoVersionInformationNode, true);
                parentNode.AppendChild(importedNode);
            }
            else
            {
                var dtmVersionInfoNode = parentNode.OwnerDocument.CreateElement("fdt", "VersionInformation", "x-schema:FDTDataTypesSchema.xml");
                dtmVersionInfoNode.SetAttribute("name", DTMDeviceTypeInfo.Name);
                dtmVersionInfoNode.SetAttribute("vendor", DTMDeviceTypeInfo.Vendor);
                dtmVersionInfoNode.SetAttribute("version", DTMDeviceTypeInfo.Version);
                dtmVersionInfoNode.SetAttribute("date", DTMDeviceTypeInfo.Date);

                parentNode.AppendChild(dtmVersionInfoNode);
            }
        }

        /// <summary>
        /// Creates the XTM device type node as xml node.
        /// </summary>
        /// <param name="parentNode">The parent node.</param>
        private void CreateXtmDeviceTypeNode(XmlNode parentNode)
        {
            var document = new XmlDocument();
            document.LoadXml(DTMDeviceTypeInfo.XmlDeviceTypeInfo);
            XmlNode deviceTypeNode = DTMDeviceTypeInfo.DTMType == Fdt.Dtm.DtmCategory.Block 
                ? document.GetElementsByTagName("BtmBlockType", "x-schema:BtmDataTypesSchema.xml")[0] 
                : document.GetElementsByTagName("DtmDeviceType", "x-schema:FDTDataTypesSchema.xml")[0];

            XmlNode importedDeviceTypeNode = parentNode.OwnerDocument.ImportNode(deviceTypeNode, true);
            parentNode.AppendChild(importedDeviceTypeNode);
        }

        /// <summary>
        /// Creates the bus information node as xml node.
        /// </summary>
        /// <param name="parentNode">The parent node.</param>
        private void CreateBusInformationNode(XmlNode parentNode)
        {
            if (DTMDeviceTypeInfo.DTMType == Fdt.Dtm.DtmCategory.Block)
            {
                // BTM has its own format (BtmConfigurationData as Stream)
                return;
            }

            if (BusAddress == null || string.IsNullOrEmpty(BusAddress.BusInformationXml))
            {
                return;
            }

            string busInformationXmlWithParents = XmlFunctions.CreateBusInformationXml(BusAddress);

            var document = new XmlDocument(NamespaceManager.NameTable);
            document.LoadXml(busInformationXmlWithParents);
            var busInformationNode = document.SelectSingleNode("dtmParam:BusInformation", NamespaceManager);

            var importedDeviceTypeNode = parentNode.OwnerDocument.ImportNode(busInformationNode, true);
            
            parentNode.AppendChild(importedDeviceTypeNode);
        }

        /// <summary>
        /// Creates the program id node as xml node.
        /// </summary>
        /// <param name="parentNode">The parent node.</param>
        private void CreateProgIdNode(XmlNode parentNode)
        {
            var progIdNode = parentNode.OwnerDocument.CreateElement("ProgId", "x-schema:FDTTopologyImportExportSchema.xml");
            progIdNode.SetAttribute("progId", DTMDeviceTypeInfo.DtmProgId);

            parentNode.AppendChild(progIdNode);
        }

        /// <summary>
        /// Imports the Data of the DeviceTypeInformation.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <param name="dataSetXmlNode">Data set xml node</param>
        /// <param name="isBlock">if set to <c>true</c> [is block].</param>
        /// <param name="baseAspects">The base aspects.</param>
        private void Import(XmlNode node, string dataSetXmlNode, bool isBlock, BaseAspects baseAspects)
        {
            // Ermittel die Typ-Informationen des DTM
            if (DTMDeviceTypeInfo == null)
            {
                DTMDeviceTypeInfo = ExtractDeviceType(node, isBlock, baseAspects);
            }

            if (string.IsNullOrEmpty(DeviceTAG))
            {
                    var attr = node.ParentNode.Attributes["label"];
                    if (attr != null)
                    {
                        DeviceTAG = attr.Value;
                    }

                // checks are performed here rather than in ImportFromXXX methods so that can be called from other
                // ImportFromXXX methods without unexpected exceptions being thrown.
                if (string.IsNullOrEmpty(DeviceTAG))
                {
                    throw new InvalidXMLException(null, DTMImportExportDataResources.InvalidXmlExceptionNoTagDefined);
                }
            }

            // Ermittel den BusAddress, falls ein BusInfo definiert ist.
            // Der BusInformationsknoten ist an der gleichen Stelle wie die "Dataset"
            BusAddress = ExtractBusAddress(node, isBlock);

            ImportDataset(node.ParentNode, dataSetXmlNode);
        }

        /// <summary>
        /// Extracts the type of the device.
        /// </summary>
        /// <param name="dtmInfoNode">The DTM information node.</param>
        /// <param name="isBlock">if set to <c>true</c> [is block].</param>
        /// <param name="baseAspects">The base aspects.</param>
        /// <returns>The extracted device type.</returns>
        private Fdt12xTypeInfoProvider ExtractDeviceType(XmlNode dtmInfoNode, bool isBlock, BaseAspects baseAspects)
        {
            string dtmProgId = GetProgId(dtmInfoNode);
            string outerXml = dtmInfoNode.OuterXml;
            Fdt.Dtm.DtmCategory dtmType = XmlFunctions.GetDtmType(dtmProgId, outerXml, baseAspects);
            var fdtVersion = new FDTVersion(outerXml, dtmType);

            XmlNode deviceTypeNode = dtmInfoNode.SelectSingleNode(isBlock ? "./btm:BtmBlockType" : "./fdt:DtmDeviceType", NamespaceManager);
            var dtmDeviceTypeInfo = new Fdt12xTypeInfoProvider(dtmType, dtmProgId, deviceTypeNode.OuterXml, fdtVersion);

            return dtmDeviceTypeInfo;
        }

        /// <summary>
        /// Gets the progId from the given dtmInfoNode.
        /// </summary>
        /// <param name="node">The Node.</param>
        private string GetProgId(XmlNode node)
        {
            XmlNode progIdNode = node.SelectSingleNode("./default:ProgId", NamespaceManager);
            if (progIdNode != null && progIdNode.Attributes != null)
            {
                return progIdNode.Attributes["progId"].InnerText;
            }

            // if ProgId is not defined, try to use UUID
            XmlNode uuidNode = node.SelectSingleNode("./default:UUID", NamespaceManager);
            if (uuidNode != null && uuidNode.Attributes != null)
            {
                string uuid = uuidNode.Attributes["uuid"].InnerText;
                using (RegistryKey progIdKey = Registry.ClassesRoot.OpenSubKey("CLSID\\" + new Guid(uuid).ToString("B") + "\\ProgID"))
                {
                    string progIdFromClsid = progIdKey != null ? progIdKey.GetValue(string.Empty) as string : null;
                    return progIdFromClsid ?? string.Empty;
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Extracts the bus address.
        /// </summary>
        /// <param name="dtmInfoNode">The DTM information node.</param>
        /// <param name="isBlock">if set to <c>true</c> [is block].</param>
        /// <returns>The extracted bus address.</returns>
        private BusAddress ExtractBusAddress(XmlNode dtmInfoNode, bool isBlock)
        {
            if (isBlock)
            {
                // An BTMNode has no Bus Address
                return null;
            }

            // Den BusInformationsknoten wird an der gleichen Stelle wie die "Dataset" gesucht
            XmlNodeList busInformationListNode = dtmInfoNode.SelectNodes("./dtmParam:BusInformation", NamespaceManager);
            BusAddress[] adr = XmlFunctions.GetBusAddressesFromBusInformationNode(busInformationListNode, NamespaceManager);

            BusAddress address = adr.Length != 0 ? adr[0] : null;
            return address;
        }

        /// <summary>
        /// Imports the data set.
        /// </summary>
        /// <param name="dtmNode">DTMNode of the XML</param>
        /// <param name="datasetXml">dataset Xml Node</param>
        private void ImportDataset(XmlNode dtmNode, string datasetXml)
        {
            XmlNode dataSetNode = dtmNode.SelectSingleNode("./default:Dataset", NamespaceManager);

            if (dataSetNode == null)
            {
                return;
            }

            XmlNode persistDataNode = dataSetNode.FirstChild;
            while (persistDataNode is XmlComment)
            {
                persistDataNode = persistDataNode.NextSibling;
            }

            if (persistDataNode == null)
            {
                return;
            }

            switch (persistDataNode.Name)
            {
                case "Stream":
                    ImportFromStreamXml(datasetXml);
                    break;
                case "PropertyBag":
                    ImportFromPropertyBagXml(datasetXml);
                    break;
                default:
                    ImportFromImportExportXml(datasetXml);
                    break;
            }
        }

        /// <summary>
        /// Import from the Given xml the stream format
        /// </summary>
        /// <param name="xml">XML to Import </param>
        private void ImportFromStreamXml(string xml)
        {
            var document = new XmlDocument(NamespaceManager.NameTable);
            document.XmlResolver = null;
            document.LoadXml(xml);

            string xpath = DTMDeviceTypeInfo.DTMType == Fdt.Dtm.DtmCategory.Block ? "./default:BTMNode/default:Dataset/default:Stream" : "./default:DTMNode/default:Dataset/default:Stream";
            XmlNode persistNode = document.SelectSingleNode(xpath, NamespaceManager);

            string dataStream = persistNode.Attributes["dataStream"].Value;
            DTMPersistentData = BinHexToByteArray(dataStream);
            DTMExportFormat = DTMExportFormatEnum.dtmPersistStream;
        }

        /// <summary>
        /// Imports from XML the propertyBag format
        /// </summary>
        /// <param name="xml">XML to Import</param>
        private void ImportFromPropertyBagXml(string xml)
        {
            var document = new XmlDocument(NamespaceManager.NameTable);
            document.XmlResolver = null;
            document.LoadXml(xml);

            string xpath = DTMDeviceTypeInfo.DTMType == Fdt.Dtm.DtmCategory.Block 
                ? "./default:BTMNode/default:Dataset/default:PropertyBag/default:Property" 
                : "./default:DTMNode/default:Dataset/default:PropertyBag/default:Property";
            var propertyBag = new MelmeNix.Runtime.Fdt1Runtime.UComPropertyBagImpl();

            XmlNodeList propertyList = document.SelectNodes(xpath, NamespaceManager);

            // For each xml Node with a property in the temp property bag
            if (propertyList != null && propertyList.Count > 0)
            {
                foreach (XmlNode propertyNode in propertyList)
                {
                    // Retrieve attributes and text of node
                    string propertyName = propertyNode.Attributes["propertyName"].Value;
                    ushort propertyValueType = ushort.Parse(propertyNode.Attributes["propertyValueType"].Value, CultureInfo.InvariantCulture);

                    string propertyValue = propertyNode.Attributes["propertyValue"].Value;
                    var propertyValueBin = BinHexToByteArray(propertyValue);

                    // The ImportNewProperty method will simply add if the property does not already exist,
                    // otherwise it will update the existing property with the new value
                    propertyBag.ImportNewProperty(propertyValueBin, propertyName, propertyValueType);
                }
            }

            DTMPersistentData = propertyBag.Buffer;
            DTMExportFormat = DTMExportFormatEnum.dtmPersistPropertyBag;
        }

        /// <summary>
        /// Imports from the given xml the import/export stream.
        /// </summary>
        /// <param name="xml">Xml to Import</param>
        private void ImportFromImportExportXml(string xml)
        {
            var document = new XmlDocument(NamespaceManager.NameTable);
            document.XmlResolver = null;
            document.LoadXml(xml);

            string xpath = DTMDeviceTypeInfo.DTMType == Fdt.Dtm.DtmCategory.Block ? "./default:BTMNode/default:Dataset/default:ImportExport" : "./default:DTMNode/default:Dataset/default:ImportExport";

            XmlNode persistNode = document.SelectSingleNode(xpath, NamespaceManager);

            string dataStream = persistNode.Attributes["dataStream"].Value;
            DTMPersistentData = BinHexToByteArray(dataStream);
            DTMExportFormat = DTMExportFormatEnum.dtmImportExport;
        }

        /// <summary>
        /// Creates Xml with Stream node from data in this object
        /// </summary>
        /// <returns>XML String for the object</returns>
        private string ExportToStreamXml()
        {
            return ExportToXml(true);
        }

        /// <summary>
        /// Creates Xml with Import Export node from data in this object
        /// </summary>
        /// <returns>XML String for the object</returns>
        private string ExportToImportExportXml()
        {
            return ExportToXml(false);
        }

        /// <summary>
        /// Creates Xml with property bag from data in this object
        /// </summary>
        /// <returns>XML String for the object</returns>
        private string ExportToPropertyBagXml()
        {
            var document = new XmlDocument();

            var propertyBagNode = document.CreateElement("PropertyBag", "x-schema:FDTTopologyImportExportSchema.xml");

            CreateDatasetElement(document).AppendChild(propertyBagNode);

            var tmpPropertyBag = new MelmeNix.Runtime.Fdt1Runtime.UComPropertyBagImpl(DTMPersistentData);
            
            for (int i = 0; i < tmpPropertyBag.PropertyCount; i++)
            {
                MelmeNix.Runtime.Fdt1Runtime.UComProperty uComProperty = tmpPropertyBag.GetProperty(i);
                string propertyValueBin = ByteArrayToBinHex(uComProperty.ValueBin);

                var propertyNode = document.CreateElement("Property", "x-schema:FDTTopologyImportExportSchema.xml");
                propertyNode.SetAttribute("propertyName", uComProperty.Name);
                propertyNode.SetAttribute("propertyValue", propertyValueBin);
                propertyNode.SetAttribute("propertyValueType", uComProperty.VariantType.ToString(CultureInfo.InvariantCulture));
                propertyBagNode.AppendChild(propertyNode);
            }

            return document.OuterXml;
        }

        /// <summary>
        /// Creates Xml-Node from data in this object
        /// </summary>
        /// <param name="stream">Stream or import/export format</param>
        /// <returns>XML string for the object</returns>
        private string ExportToXml(bool stream)
        {
            string persistDataHex = ByteArrayToBinHex(DTMPersistentData);

            var document = new XmlDocument();

            var persistDataNode = document.CreateElement(stream ? "Stream" : "ImportExport", "x-schema:FDTTopologyImportExportSchema.xml");
            persistDataNode.SetAttribute("dataStream", persistDataHex);

            CreateDatasetElement(document).AppendChild(persistDataNode);

            return document.OuterXml;
        }

        /// <summary>
        /// Creates the Dataset element
        /// </summary>
        /// <param name="document">Document to Import</param>
        /// <returns>XMLElement containing the data set ready to return</returns>
        private XmlElement CreateDatasetElement(XmlDocument document)
        {
            var datasetElement = document.CreateElement("Dataset", "x-schema:FDTTopologyImportExportSchema.xml");
            datasetElement.SetAttribute("systemTag", DTMID);
            document.AppendChild(datasetElement);
            return datasetElement;
        }
    }
}
