namespace MelmeNix.DtmRuntime.Fdt1
{
    using Fdt;
    using Fdt.Dtm;
    using MelmeNix.DtmRuntime.Fdt1.Resources;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Persistence.Utilities;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.Utilities.Fdt1;
    using MelmeNix.Runtime.Utilities.Fdt3;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using System.Runtime.Serialization;
    using System.Text.RegularExpressions;
    using System.Xml;
    using System.Xml.XPath;

    /// <summary>
    /// Class for gathering the important information from the FdtXml returned from IDTM.FdtInfo
    /// </summary>
    internal class TypeInfoProviderFdt1 : TypeInfoProvider, ITypeInfoProvider, ITypeInfoProviderFdt1
    {
        /// <summary>
        /// Accepts 32 hex digits with optional hyphens and optional surrounding braces or
        /// parentheses. The ends are not anchored, so a longer string that only contains such a run
        /// still matches, and the Guid constructor then decides whether it parses.
        /// </summary>
        private static readonly Regex GuidExpression = new Regex("[{(]?[a-fA-F0-9]{8}[-]?([a-fA-F0-9]{4}[-]?){3}[a-fA-F0-9]{12}[)}]?", RegexOptions.Compiled);

        private readonly TypeInfoProviderFdt1Data _data;

        private string _deviceIconName;
        private Icon _deviceIcon;
        private IconCollection _icons;
        private BitmapCollection _bitmaps;
        private DataSetFormat[] _supportedDataFormatInfos;

        /// <summary>
        /// Initializes a new instance of the <see cref="TypeInfoProviderFdt1"/> class.
        /// </summary>
        /// <param name="dtmCategory">The DTM category.</param>
        /// <param name="dtmProgId">The prog identifier of the DTM.</param>
        /// <param name="dtmDeviceTypeInfo">The DTM device type information.</param>
        /// <param name="supportedFdtVersion">The supported FDT version.</param>
        /// <param name="identifyDeviceTypeWithItsId">A value indicating whether the device type will be identified with device type identifier (such as <c>DeviceType.deviceTypeID</c>)
        ///  rather than its property values (such as Name, Version, etc).</param>
        internal TypeInfoProviderFdt1(
            DtmCategory dtmCategory,
            string dtmProgId,
            string dtmDeviceTypeInfo,
            FDTVersion supportedFdtVersion,
            bool identifyDeviceTypeWithItsId = true)
            : this(identifyDeviceTypeWithItsId)
        {
            // A null prog identifier gives ArgumentNullException, and an empty one gives
            // ArgumentException. This lets callers tell the two cases apart.
            if (string.IsNullOrEmpty(dtmProgId))
            {
                if (dtmProgId == null)
                {
                    throw new ArgumentNullException("dtmProgId", RuntimeFrameResources.ArgumentNullExceptionInvalidProgId);
                }

                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidProgId, "dtmProgId");
            }

            if (dtmDeviceTypeInfo == null)
            {
                throw new ArgumentNullException("dtmDeviceTypeInfo", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmDeviceTypeInfoXmlFragment);
            }

            if (supportedFdtVersion == null)
            {
                throw new ArgumentNullException("supportedFdtVersion", RuntimeFrameResources.ArgumentNullExceptionInvalidFdtVersionObject);
            }

            this.Initialize(dtmProgId, dtmDeviceTypeInfo, supportedFdtVersion, dtmCategory);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TypeInfoProviderFdt1"/> class.
        /// </summary>
        /// <param name="deviceTypeInfoEntry">The device type information entry.</param>
        /// <param name="identifyDeviceTypeWithItsId">A value indicating whether the device type will be identified with device type identifier (such as <c>DeviceType.deviceTypeID</c>)
        ///  rather than its property values (such as Name, Version, etc).</param>
        internal TypeInfoProviderFdt1(IDeviceTypeInfoEntry deviceTypeInfoEntry, bool identifyDeviceTypeWithItsId = true)
            : this(identifyDeviceTypeWithItsId)
        {
            // The prog identifier stays null when the catalogue entry's DTM is not an FDT 1 entry.
            // Initialize stores it as it is.
            string dtmProgId = null;
            IDtmInfoEntryFdt1 dtmEntry = deviceTypeInfoEntry.DTM as IDtmInfoEntryFdt1;
            if (dtmEntry != null)
            {
                dtmProgId = dtmEntry.ProgId;
            }

            var supportedFdtVersion = new FDTVersion(deviceTypeInfoEntry.FdtVersion);
            // This must come before ExtraInitWithCatalogEntry. Otherwise the icon from the
            // catalogue entry would be set on a provider whose XML fields are not filled yet.
            this.Initialize(dtmProgId, deviceTypeInfoEntry.FDTXml, supportedFdtVersion, deviceTypeInfoEntry.DTMType);
            this.ExtraInitWithCatalogEntry(deviceTypeInfoEntry);
        }

        /// <summary>
        /// A value indicating whether the device type will be identified with device type identifier (such as <c>DeviceType.deviceTypeID</c>)
        ///  rather than its property values (such as Name, Version, etc).
        /// </summary>
        private bool _identifyDeviceTypeWithItsId = true;

        /// <summary>
        /// Initializes a new instance of the <see cref="TypeInfoProviderFdt1"/> class.
        /// </summary>
        /// <param name="identifyDeviceTypeWithItsId">A value indicating whether the device type will be identified with device type identifier (such as <c>DeviceType.deviceTypeID</c>)
        ///  rather than its property values (such as Name, Version, etc).</param>
        internal TypeInfoProviderFdt1(bool identifyDeviceTypeWithItsId = true)
        {
            _identifyDeviceTypeWithItsId = identifyDeviceTypeWithItsId;
            _data = new TypeInfoProviderFdt1Data();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TypeInfoProviderFdt1"/> class.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="identifyDeviceTypeWithItsId">A value indicating whether the device type will be identified with device type identifier (such as <c>DeviceType.deviceTypeID</c>)
        ///  rather than its property values (such as Name, Version, etc).</param>
        private TypeInfoProviderFdt1(TypeInfoProviderFdt1Data data, bool identifyDeviceTypeWithItsId = true)
        {
            // Used only by TryDeserialize. The fields parsed from the XML are rebuilt from the
            // stored XML, because only the four members of TypeInfoProviderFdt1Data are persisted.
            _data = data;
            _identifyDeviceTypeWithItsId = identifyDeviceTypeWithItsId;
            this.InitializeByTypeInfoXml();
        }

        /// <summary>
        /// Gets the classification.
        /// </summary>
        /// <value>
        /// The classification.
        /// </value>
        public DTMClassification Classification
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the prog the original identifier of the DTM.
        /// </summary>
        /// <value>
        /// The prog the original identifier.
        /// </value>
        public string DtmProgId
        {
            get
            {
                return _data.DtmProgId;
            }
        }

        /// <summary>
        /// Gets the identifier version.
        /// </summary>
        /// <value>
        /// The identifier version.
        /// </value>
        public int IDVersion
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets the XML DeviceTypeInfo.
        /// </summary>
        /// <value>
        /// The type info xml string.
        /// </value>
        public string XmlDeviceTypeInfo
        {
            get
            {
                return _data.TypeInfoXml;
            }
        }

        /// <summary>
        /// Gets the classifications.
        /// </summary>
        /// <value>
        /// The classifications.
        /// </value>
        public FdtList<DeviceClassification> Classifications
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets the DeviceTypeVariants of the device.
        /// </summary>
        /// <value>
        /// The DeviceTypeVariants.
        /// </value>
        public IDeviceTypeVariantFdt1[] Fdt12XDeviceTypeVariants
        {
            get;
            protected set;
        }

        /// <summary>
        /// Gets the icon of the device.
        /// </summary>
        /// <value>
        /// The icon of the device.
        /// </value>
        public string Icon
        {
            get
            {
                // An empty result is not cached as a final value. When no online icon exists, the
                // lookup is repeated on every call.
                if (string.IsNullOrEmpty(_deviceIconName))
                {
                    _deviceIconName = this.DeviceIcons[DTMDeviceState.Online] ?? string.Empty;
                }

                return _deviceIconName;
            }
        }

        /// <summary>
        /// Gets the device bitmaps.
        /// </summary>
        /// <value>
        /// The device bitmaps.
        /// </value>
        /// <exception cref="ArgumentException"><c>ArgumentException</c>.</exception>
        public BitmapCollection DeviceBitmaps
        {
            get
            {
                // Built lazily from the current XML; UseDeviceTypeVariant resets it.
                return _bitmaps ?? (_bitmaps = new BitmapCollection(this.XmlDeviceTypeInfo));
            }
        }

        /// <summary>
        /// Gets the device icon.
        /// </summary>
        /// <value>
        /// The device icon.
        /// </value>
        public Icon DeviceIcon
        {
            get
            {
                // A catalogue entry may set the icon beforehand through ExtraInitWithCatalogEntry.
                // In that case the icon is not recreated from the name.
                return _deviceIcon ?? (_deviceIcon = Utility.CreateIcon(this.Icon));
            }
        }

        /// <summary>
        /// Gets the device type info, which is read from the FdtXml properties and returned as a string.
        /// </summary>
        /// <value>
        /// The device type info, which is read from the FdtXml properties and returned as a string.
        /// </value>
        public string Descriptor
        {
            get
            {
                // Parses the whole XML on every call. Invalid XML makes LoadXml throw here.
                return GetInfoFromXml(this._data.TypeInfoXml);
            }
        }

        /// <summary>
        /// Gets the type of the device. The Device type as enumerated value. (Consider the "alternative" framework!)
        /// </summary>
        /// <value>
        /// The type of the device.
        /// </value>
        public override DtmCategory DTMType
        {
            get
            {
                return this._data.DtmCategory;
            }
        }

        /// <summary>
        /// Gets the supported FDT version.
        /// </summary>
        /// <value>
        /// The major version.
        /// </value>
        public override FDTVersion SupportedFDTVersion
        {
            get
            {
                // The version is parsed from the stored string on each access, so the serialized
                // form stays a plain string.
                return FDTVersion.Parse(this._data.SupportedFdtVersion);
            }
        }

        /// <summary>
        /// Gets the device icons.
        /// </summary>
        /// <value>
        /// The device icons.
        /// </value>
        internal IconCollection DeviceIcons
        {
            get
            {
                return _icons ?? (_icons = new IconCollection(this.DTMType, this.XmlDeviceTypeInfo));
            }
        }

        /// <summary>
        /// Uses the device type variant.
        /// </summary>
        /// <param name="variantFdt1">The variant fdt1.</param>
        /// <exception cref="ArgumentNullException">
        /// </exception>
        public void UseDeviceTypeVariant(IDeviceTypeVariantFdt1 variantFdt1)
        {
            if (variantFdt1 == null)
            {
                throw new ArgumentNullException("variantFdt1");
            }

            // UseTypeVariant may replace the XML string through the ref parameter. The fields and
            // images parsed from the old XML are then read again from the new one.
            var xml = _data.TypeInfoXml;
            DeviceTypeVariantFdt1.UseTypeVariant(variantFdt1, ref xml);
            _data.TypeInfoXml = xml;
            _icons = null;
            _bitmaps = null;
            _deviceIconName = null;
            this.InitializeByTypeInfoXml();
        }

        /// <summary>
        /// Compares the current instance with another object of the same type.
        /// </summary>
        /// <param name="other">Object to compare with this instance.</param>
        /// <returns>
        /// A 32-bit signed integer that indicates the relative order of the comparands.
        /// </returns>
        public override int CompareTo(object other)
        {
            if (ReferenceEquals(this, other))
            {
                return 0;
            }

            var otherTypeInfo = other as TypeInfoProviderFdt1;
            if (otherTypeInfo == null)
            {
                // Anything that is not a TypeInfoProviderFdt1, including null, sorts before this
                // instance.
                return 1;
            }

            // The icon name is compared first, ignoring case. The base comparison only decides
            // ties.
            var iconDiff = string.Compare(this.Icon, otherTypeInfo.Icon, StringComparison.OrdinalIgnoreCase);
            if (iconDiff != 0)
            {
                return iconDiff;
            }

            return base.CompareTo(other);
        }

        /// <summary>
        /// Serializes this object.
        /// </summary>
        /// <returns><c>byte[]</c>.</returns>
        public byte[] Serialize()
        {
            var serializer = new StandardSerializer();
            return serializer.Serialize(_data);
        }

        internal static string BuildIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry, bool identifyDeviceTypeWithItsId = true)
        {
            if (deviceTypeInfoEntry == null)
            {
                throw new ArgumentNullException("deviceTypeInfoEntry");
            }

            return BuildIdentifier(GetIdentifierItemsFromCatalogEntry(deviceTypeInfoEntry, identifyDeviceTypeWithItsId));
        }

        /// <summary>
        /// Tries to deserialize given byte buffer to an instance.
        /// </summary>
        /// <param name="data">The byte buffer.</param>
        /// <param name="identifyDeviceTypeWithItsId">A value indicating whether the device type will be identified with device type identifier (such as <c>DeviceType.deviceTypeID</c>)
        ///  rather than its property values (such as Name, Version, etc).</param>
        /// <returns>Deserialized object or null if given byte buffer is an invalid content.</returns>
        internal static TypeInfoProviderFdt1 TryDeserialize(byte[] data, bool identifyDeviceTypeWithItsId = true)
        {
            var serializer = new StandardSerializer();
            var dataObj = serializer.TryDeserialize<TypeInfoProviderFdt1Data>(data);
            if (dataObj == null)
            {
                return null;
            }

            return new TypeInfoProviderFdt1(dataObj, identifyDeviceTypeWithItsId);
        }

        /// <summary>
        /// Gets the comparing value items.
        /// </summary>
        /// <returns></returns>
        protected override List<string> GetComparingValueItems()
        {
            var values = base.GetComparingValueItems();
            // The prog identifier, classification and IDVersion are appended to the base items. So
            // two providers that differ only in those values still compare unequal.
            values.Add(TrimCompareString(this.DtmProgId));
            values.Add(this.Classification.ToString());
            // "D" gives plain decimal digits, for example 3 becomes "3", with no separators from
            // the culture.
            values.Add(this.IDVersion.ToString("D"));
            return values;
        }

        /// <summary>
        /// Gets the identifier items.
        /// </summary>
        /// <returns>The array of identifier items.</returns>
        protected override string[] GetIdentifierItems()
        {
            return GetIdentifierItemsFromProvider(this, _identifyDeviceTypeWithItsId);
        }

        private static bool IsGuid(string candidate, out Guid output)
        {
            var isValid = false;
            output = Guid.Empty;

            if (candidate != null && GuidExpression.IsMatch(candidate))
            {
                // The Guid constructor can still throw when the match is only part of a longer
                // candidate string.
                output = new Guid(candidate);
                isValid = true;
            }

            return isValid;
        }

        private static string GetInfoFromXml(string xmlDeviceTypeInfo)
        {
            var document = new XmlDocument();
            document.LoadXml(xmlDeviceTypeInfo);

            // A single DeviceType element is preferred. A DeviceTypes list is the fallback; when
            // neither exists, the result is an empty string.
            var nodeList = document.GetElementsByTagName("DeviceType");
            if (nodeList.Count == 0)
            {
                nodeList = document.GetElementsByTagName("DeviceTypes");
            }

            return nodeList[0]?.Attributes?["catalog"]?.Value ?? string.Empty;
        }

        private static string[] GetIdentifierItemsFromProvider(TypeInfoProviderFdt1 providerFdt1, bool identifyDeviceTypeWithItsId)
        {
            // An FDT 1.2.1 provider with a non-empty deviceTypeID is keyed by that ID, and by the
            // version only when version sensitivity is on. All other providers are keyed by
            // vendor, name, version and protocols.
            if (((providerFdt1.SupportedFDTVersion == FDTVersion.FdtVersion121)
                && (providerFdt1.ID != Guid.Empty))
                && identifyDeviceTypeWithItsId)
            {
                return GetIdentifierItemsWithDeviceTypeId(providerFdt1.ID, providerFdt1.Version);
            }

            return GetIdentifierItemsWithoutDeviceTypeId(
                providerFdt1.Name,
                providerFdt1.Vendor,
                providerFdt1.Version,
                BuildProtocolsString(providerFdt1.RequiredProtocols),
                BuildProtocolsString(providerFdt1.SupportedProtocols));
        }

        private static string[] GetIdentifierItemsFromCatalogEntry(IDeviceTypeInfoEntry deviceTypeInfoEntry, bool identifyDeviceTypeWithItsId)
        {
            var fdtVersion = new FDTVersion(deviceTypeInfoEntry.FdtVersion);
            // Mirrors GetIdentifierItemsFromProvider, so a catalogue entry and a provider built
            // from it produce the same identifier.
            if (((fdtVersion == FDTVersion.FdtVersion121)
                && (deviceTypeInfoEntry.Id != Guid.Empty))
                && identifyDeviceTypeWithItsId)
            {
                return GetIdentifierItemsWithDeviceTypeId(deviceTypeInfoEntry.Id, deviceTypeInfoEntry.Version);
            }

            return GetIdentifierItemsWithoutDeviceTypeId(
                deviceTypeInfoEntry.Name,
                deviceTypeInfoEntry.Vendor.Name,
                deviceTypeInfoEntry.Version,
                BuildProtocolsString(deviceTypeInfoEntry.RequiredProtocols),
                BuildProtocolsString(deviceTypeInfoEntry.SupportedProtocols));
        }

        private static string[] GetIdentifierItemsWithDeviceTypeId(Guid deviceTypeId, string version)
        {
            var ret = new List<string>();

            ret.Add(GuidConverter.GuidToString(deviceTypeId));
            if (VersionSensitiveForDeviceType)
            {
                ret.Add(TrimCompareString(version));
            }

            return ret.ToArray();
        }

        private static string[] GetIdentifierItemsWithoutDeviceTypeId(
            string name,
            string vendorName,
            string version,
            string requiredProtocols,
            string supportedProtocols)
        {
            var ret = new List<string>();

            // The order vendor, name, optional version, required protocols, supported protocols is
            // part of the identifier. Changing it changes every identifier that is built.
            ret.Add(TrimCompareString(vendorName));
            ret.Add(TrimCompareString(name));

            if (VersionSensitiveForDeviceType)
            {
                ret.Add(TrimCompareString(version));
            }

            ret.Add(requiredProtocols);
            ret.Add(supportedProtocols);

            return ret.ToArray();
        }

        private static string BuildProtocolsString(IEnumerable<IProtocolEntry> protocols)
        {
            if (protocols == null)
            {
                return string.Empty;
            }

            // Null protocol entries are skipped, so a list holding only nulls gives the same
            // string as an empty list.
            return BuildProtocolsString(protocols.Where(p => (p != null)).Select(p => p.ProtocolId));
        }

        private void Initialize(string dtmProgId, string dtmDeviceTypeInfo, FDTVersion supportedFdtVersion, DtmCategory dtmCategory)
        {
            // All four values must be stored before InitializeByTypeInfoXml. Parsing reads the
            // category and the FDT version back from _data.
            _data.DtmCategory = dtmCategory;
            _data.DtmProgId = dtmProgId;
            _data.TypeInfoXml = dtmDeviceTypeInfo;
            _data.SupportedFdtVersion = supportedFdtVersion.ToString();

            this.InitializeByTypeInfoXml();
        }

        private void ExtraInitWithCatalogEntry(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            _deviceIcon = deviceTypeInfoEntry.DeviceIcon;
        }

        private void InitializeByTypeInfoXml()
        {
            // With null or empty XML, nothing is parsed and the properties keep their defaults.
            if (string.IsNullOrEmpty(this.XmlDeviceTypeInfo))
            {
                return;
            }

            this.InitializeTypeInfo();
            this.InitSupportedProtocols();
            this.InitRequiredProtocols();
            this.InitHelpInfos();
            this.InitDataSetFormats();
        }

        private void InitializeTypeInfo()
        {
            // True only for the Gateway category. That value then selects the DTM namespace and
            // XPath instead of the device type ones.
            bool isDtm = this.DTMType.CompareTo(DtmCategory.Gateway) == 0;

            XmlDocument document = new XmlDocument();
            var namespaceManager = new XmlNamespaceManager(document.NameTable);

            namespaceManager.AddNamespace("d", BusParameterFdt1.GetNamespace(this.SupportedFDTVersion));
            namespaceManager.AddNamespace("a", "http://www.fdt-jip.org/JIP/Framework/ASAM_FDT_V14");
            // This replaces the "d" mapping added two lines above, so only the DTM or device type
            // namespace is in effect for the queries.
            namespaceManager.AddNamespace("d", isDtm ? DtmFdt1.GetNamespace(this.SupportedFDTVersion) : DeviceTypeFdt1.GetNamespace(this.SupportedFDTVersion));

            try
            {
                document.LoadXml(this.XmlDeviceTypeInfo);
                var targetXPath = isDtm ? TypeInfoFdt1.DtmTypeInfoXPath : TypeInfoFdt1.DeviceTypeTypeInfoXPath;
                var typeInfoNode = document.SelectSingleNode(targetXPath, namespaceManager);
                var attributes = typeInfoNode.Attributes;

                var valueString = attributes["classification"]?.Value;
                // The classification is parsed ignoring case. A missing attribute gives Unknown,
                // while an unknown value throws and is wrapped below.
                this.Classification = valueString != null ? (DTMClassification)Enum.Parse(typeof(DTMClassification), valueString, true) : DTMClassification.Unknown;

                valueString = attributes["deviceTypeID"]?.Value;
                // An ID that is already set is kept, and the XML value only fills an empty one.
                if (valueString != null && (this.ID == Guid.Empty))
                {
                    this.ID = new Guid(valueString);
                }

                valueString = attributes["idVersion"]?.Value;
                if (valueString != null)
                {
                    this.IDVersion = int.Parse(valueString, System.Globalization.CultureInfo.InvariantCulture);
                }

                attributes = typeInfoNode.SelectSingleNode(TypeInfoFdt1.IdentificationTagXPath, namespaceManager).Attributes;
                valueString = attributes["productVariant"]?.Value;
                // Name is always overwritten, with null when productVariant is missing. Version,
                // date and vendor keep their earlier values when their attributes are absent.
                this.Name = valueString;

                valueString = attributes["version"]?.Value;
                if (valueString != null)
                {
                    this.Version = valueString;
                }

                valueString = attributes["date"]?.Value;
                if (valueString != null)
                {
                    this.Date = valueString;
                }

                valueString = attributes["vendor"]?.Value;
                if (valueString != null)
                {
                    this.Vendor = valueString;
                }
            }
            catch (Exception ex)
            {
                // Any failure while parsing, including a missing node (NullReferenceException), a
                // bad GUID or a bad number, reaches callers as ArgumentException with the original
                // as inner exception.
                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidDeviceTypeInfoXml, ex);
            }
        }

        private void InitSupportedProtocols()
        {
            this.SupportedProtocols = this.XmlDeviceTypeInfo.GetSupportedBusProtocols();
            if (this.DTMType == DtmCategory.Device)
            {
                // A device without supported protocols falls back to its required protocols, so it
                // still gets a non-empty supported list where possible.
                if (this.SupportedProtocols == null || this.SupportedProtocols.Count == 0)
                {
                    this.SupportedProtocols = this.XmlDeviceTypeInfo.GetRequiredBusProtocols();
                }
            }
        }

        private void InitRequiredProtocols()
        {
            this.RequiredProtocols = (this.DTMType.CompareTo(DtmCategory.Device) == 0)
                                         ? this.XmlDeviceTypeInfo.GetRequiredBusProtocols()
                                         : null;
        }

        private void InitHelpInfos()
        {
            this.HelpInfos = GetHelpInfos(this.XmlDeviceTypeInfo, this.DTMType);
        }

        public static IHelpInfo[] GetHelpInfos(string xml, DtmCategory type)
        {
            List<IHelpInfo> helpInfos = new List<IHelpInfo>();
            XmlDocument doc = InternalFactoryFdt1.GetWellformedXml(xml, type);

            XmlNamespaceManager ns = new XmlNamespaceManager(doc.NameTable);
            ns.AddNamespace("a", "http://www.fdt-jip.org/JIP/Framework/ASAM_FDT_V14");

            var nodes = doc.SelectNodes("./a:DataModel/a:Data[@category=\"1\"]/a:Content/a:HelpFile", ns);
            if (nodes != null && nodes.Count > 0)
            {
                foreach (XmlNode node in nodes)
                {
                    var attr = node.Attributes;
                    // The XPath already filters on the Data category. This check is on the
                    // HelpFile element's own category attribute.
                    if (attr?["category"]?.Value == "1")
                    {
                        string tite = attr["title"]?.Value;
                        string title = tite ?? string.Empty;
                        string summar = attr["contextID"]?.Value;
                        string summary = summar ?? string.Empty;
                        string categor = attr["category"]?.Value;
                        string category = categor ?? string.Empty;
                        
                        // The URI is looked up in order: name HTML, then name HTML_FILE, then
                        // include TRUE with format HTML. Only the last case reads the path from
                        // the include attribute instead of name.
                        XmlNode infoNode = node.SelectSingleNode("./a:URI[@name=\"HTML\"]", ns);
                        string include = "name";
                        if (infoNode == null)
                        {
                            infoNode = node.SelectSingleNode("./a:URI[@name=\"HTML_FILE\"]", ns);
                        }

                        if (infoNode == null)
                        {
                            infoNode = node.SelectSingleNode("./a:URI[@include=\"TRUE\"][@format=\"HTML\"]", ns);
                            include = "include";
                        }

                        if (infoNode != null)
                        {
                            var helpInfo = infoNode.Attributes;
                            string valu = helpInfo?[include]?.Value;
                            string value = valu ?? string.Empty;
                            string contentTyp = helpInfo?["contentType"]?.Value;
                            string contentType = contentTyp ?? string.Empty;

                            // Entries without a title or without a path are dropped silently.
                            if (title.Length > 0 && value.Length > 0)
                            {
                                HelpInfo hi = new HelpInfo(title, value, contentType, summary, category);
                                helpInfos.Add(hi);
                            }
                        }
                    }
                }
            }

            return helpInfos.ToArray();
        }

        private void InitDataSetFormats()
        {
            // Data set formats are read only for FDT 1.2.1. For other versions the formats stay
            // unset.
            if (this.SupportedFDTVersion == FDTVersion.FdtVersion121)
            {
                if (this.CurrentDataSetFormat == null || this.CurrentDataSetFormat.Id == Guid.Empty)
                {
                    var info = this.XmlDeviceTypeInfo.GetCurrentDataSetFormat();
                    Guid format;
                    if (info != null && IsGuid(info.Id, out format))
                    {
                        this.CurrentDataSetFormat = new Fdt.Dtm.DatasetFormat(format);
                    }
                }

                // Supported formats are computed once per instance. Entries whose ID is not a GUID
                // are skipped.
                if (_supportedDataFormatInfos == null)
                {
                    var formats = new FdtList<Fdt.Dtm.DatasetFormat>();
                    _supportedDataFormatInfos = this.XmlDeviceTypeInfo.GetSupportedDataSetFormats();
                    foreach (var tempFormat in _supportedDataFormatInfos)
                    {
                        Guid format;
                        if (IsGuid(tempFormat.Id, out format))
                        {
                            formats.Add(new Fdt.Dtm.DatasetFormat(format));
                        }
                    }

                    this.SupportedDataSetFormats = formats.GetValidList();
                }
            }
        }

        #region Explicit ITypeInfoProviderFdt1 members

        string ITypeInfoProvider.Name
        {
            get
            {
                return this.Name;
            }
        }
        string ITypeInfoProvider.Version
        {
            get
            {
                return this.Version;
            }
        }
        string ITypeInfoProvider.Date
        {
            get
            {
                return this.Date;
            }
        }
        string ITypeInfoProvider.Vendor
        {
            get
            {
                return this.Vendor;
            }
        }
        Guid ITypeInfoProvider.ID
        {
            get
            {
                return this.ID;
            }
        }
        IReadOnlyCollection<BusProtocol> ITypeInfoProvider.SupportedProtocols
        {
            get
            {
                return this.SupportedProtocols;
            }
        }
        IReadOnlyCollection<BusProtocol> ITypeInfoProvider.RequiredProtocols
        {
            get
            {
                return this.RequiredProtocols;
            }
        }
        IHelpInfo[] ITypeInfoProvider.HelpInfos
        {
            get
            {
                return this.HelpInfos;
            }
        }
        DatasetFormat ITypeInfoProvider.CurrentDataSetFormat
        {
            get
            {
                return this.CurrentDataSetFormat;
            }
        }
        FdtList<DatasetFormat> ITypeInfoProvider.SupportedDataSetFormats
        {
            get
            {
                return this.SupportedDataSetFormats;
            }
        }
        string ITypeInfoProvider.Identifier
        {
            get
            {
                return this.Identifier;
            }
        }
        string ITypeInfoProvider.ComparingValue
        {
            get
            {
                return this.ComparingValue;
            }
        }
        #endregion

        /// <summary>
        /// The short member names p, i, v and c are the persisted keys. Renaming them breaks
        /// reading of data that has already been serialized.
        /// </summary>
        [DataContract]
        private class TypeInfoProviderFdt1Data
        {
            [DataMember(Name = "p")]
            public string DtmProgId { get; set; }

            [DataMember(Name = "i")]
            public string TypeInfoXml { get; set; }

            [DataMember(Name = "v")]
            public string SupportedFdtVersion { get; set; }

            [DataMember(Name = "c")]
            public DtmCategory DtmCategory { get; set; }
        }
    }
}
