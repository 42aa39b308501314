namespace MelmeNix.DtmRuntime.Fdt1
{
    using MelmeNix.Runtime;
    using static MelmeNix.Runtime.DTMCatalogDataset;

    /// <summary>
    /// representetive for Fdt1
    /// </summary>
    internal class DeviceIdentificationEntryFdt1 : IDeviceIdentificationEntry
    {
        #region PRIVATE FIELDS

        
        /// <summary>
        /// The catalog row this entry wraps; every identification value is read from its FDT XML
        /// columns.
        /// </summary>
        private readonly DeviceIdentificationRow innerRow;
        private readonly IDtmCatalogData catalogData;

        /// <summary>
        /// Cached on first read of ProtocolID, so later reads return the same instance.
        /// </summary>
        private IdentAttribute protocolID;

        #endregion

        #region INTERNAL CONSTRUCTORS

        internal DeviceIdentificationEntryFdt1(IDtmCatalogData catalogData, DeviceIdentificationRow row)
        {
            this.catalogData = catalogData;
            this.innerRow = row;
        }

        #endregion

        #region IDeviceIdentificationEntry MEMBERS

        public string FdtXml => innerRow.FDTXML;

        public string FDTXmlType => innerRow.FDTXmlType;

        public IDeviceTypeInfoEntry DeviceTypes => catalogData.CreateDeviceTypeInfo(innerRow.DeviceTypeRow);


        /// <summary>
        /// Get the ManufacturerId attribute defined in the DeviceTypeFun element <see cref="ElementNames.ManufacturerId"/>
        /// <see cref="AttributeNames.FdtType"/>
        /// <para>
        /// If no attribute ist set, the <see cref="IdentAttribute.Value"/> is String.Empty. 
        /// </para>
        /// 
        /// </summary>
        public IdentAttribute ManufacturerId =>
            GetIdentAttribute(ElementPaths.ManufacturerId, AttributeNames.ManufacturerId);

        /// <summary>
        /// Get the DeviceTypeId attribute defined in the DeviceTypeFun element <see cref="ElementNames.DeviceTypeId"/>
        /// <see cref="AttributeNames.FdtType"/>
        /// <para>
        /// If no attribute ist set, the <see cref="IdentAttribute.Value"/> is String.Empty. 
        /// </para>
        /// </summary>
        public IdentAttribute DeviceTypeId =>
            GetIdentAttribute(ElementPaths.DeviceTypeId, AttributeNames.DeviceTypeId);

        /// <summary>
        /// Get the BusProtocol attribute defined in the DeviceTypeFun element <see cref="ElementNames.BusProtocol"/>
        /// <see cref="AttributeNames.FdtType"/>
        /// <para>
        /// If no attribute ist set, the <see cref="IdentAttribute.Value"/> is String.Empty. 
        /// </para>
        /// </summary>
        public IdentAttribute BusProtocol =>
            GetIdentAttribute(ElementPaths.BusProtocol, AttributeNames.BusProtocol);

        public IdentAttribute ProtocolID
        {
            get
            {
                // Built once from the row's protocol ID; later changes to the row are not
                // reflected after the first read.
                return protocolID ?? (protocolID = new SimpleIdentAttribute(AttributeNames.ProtocolID, innerRow.ProtocolID.ToString()));
            }
        }

        /// <summary>
        /// Get the BusProtocolVersion attribute defined in the DeviceTypeFun element <see cref="ElementNames.BusProtocolVersion"/>
        /// <see cref="AttributeNames.FdtType"/>
        /// <para>
        /// If no attribute ist set, the <see cref="IdentAttribute.Value"/> is String.Empty. 
        /// </para>
        /// </summary>
        public IdentAttribute BusProtocolVersion =>
            GetIdentAttribute(ElementPaths.BusProtocolVersion, AttributeNames.BusProtocolVersion);

        /// <summary>
        /// Get the ProtocolIdentificationProfile attribute defined in the DeviceTypeFun element <see cref="ElementNames.ProtocolIdentificationProfile"/>
        /// <see cref="AttributeNames.FdtType"/>
        /// <para>
        /// Always return an empty string, because this attribute exists only in fdt20
        /// </para>
        /// </summary>
        public IdentAttribute ProtocolIdentificationProfile => new SimpleIdentAttribute(AttributeNames.ProtocolCode, string.Empty);

        /// <summary>
        /// Get the SoftwareRevision attribute defined in the DeviceTypeFun element <see cref="ElementNames.SoftwareRevision"/>
        /// <see cref="AttributeNames.FdtType"/>
        /// <para>
        /// If no attribute ist set, the <see cref="IdentAttribute.Value"/> is String.Empty. 
        /// </para>
        /// </summary>
        public IdentAttribute SoftwareRevision =>
            GetIdentAttribute(ElementPaths.SoftwareRevision, AttributeNames.SoftwareRevision);

        /// <summary>
        /// Get the HardwareRevision attribute defined in the DeviceTypeFun element <see cref="ElementNames.HardwareRevision"/>
        /// <see cref="AttributeNames.FdtType"/>
        /// <para>
        /// If no attribute ist set, the <see cref="IdentAttribute.Value"/> is String.Empty. 
        /// </para>
        /// </summary>
        public IdentAttribute HardwareRevision =>
            GetIdentAttribute(ElementPaths.HardwareRevision, AttributeNames.HardwareRevision);

        /// <summary>
        /// <para>
        /// Gets the attribute value of the attribute SupportLevel defined in the element hirarchie
        /// defined in 0:.IDD.Features.SupportsDownstreamParsing.(value)
        /// </para>
        /// <para>
        /// Is 'IdentAttribute.Value' is String.Empty the attribute does not exists.
        /// </para>
        /// </summary>
        public IdentAttribute SupportLevel
        {
            // The identification XML is parsed again on every read; nothing is cached here.
            get
            {
                // The typed document is preferred and the plain FDT XML is only a fallback when
                // the typed one is null or empty. LoadXml throws if both are empty.
                var identDoc = string.IsNullOrEmpty(this.FDTXmlType) ? this.FdtXml : this.FDTXmlType;
                var xmlDoc = new System.Xml.XmlDocument();
                xmlDoc.LoadXml(identDoc);

                System.Xml.XmlNamespaceManager nsmgr = new System.Xml.XmlNamespaceManager(xmlDoc.NameTable);
                nsmgr.AddNamespace(Bmt.BmtNamespacePrefix, Bmt.BmtNamespace);
                nsmgr.AddNamespace(Catalog.CatNamespacePrefix, Catalog.CatNamespace);

                // The path has no prefix, so it only matches an element in no namespace; the
                // namespace manager is not used by it.
                System.Xml.XmlNode paramNode = xmlDoc.SelectSingleNode("IDD.Features.SupportsDownstreamParsing", nsmgr);

                // A missing element and an element without attributes both yield an empty value,
                // the same as a missing "value" attribute.
                if (paramNode?.Attributes == null)
                {
                    return new SimpleIdentAttribute(AttributeNames.SupportLevel, string.Empty);
                }

                System.Xml.XmlAttribute attr = paramNode.Attributes["value"];
                if (attr != null)
                {
                    return new SimpleIdentAttribute(AttributeNames.SupportLevel, attr.Value);
                }

                return new SimpleIdentAttribute(AttributeNames.SupportLevel, string.Empty);
            }
        }

        /// <summary>
        /// Gets the Identification element <see cref="ElementNames.CustomIdentAttributes"/> defined in the TAG fdt-xxx
        /// </summary>
        public ICustomIdentAttributes CustomIdentAttributes
        {
            get
            {
                // Same document choice as SupportLevel, but an empty document returns null here
                // instead of throwing.
                var identDoc = string.IsNullOrEmpty(this.FDTXmlType) ? this.FdtXml : this.FDTXmlType;
                if (string.IsNullOrEmpty(identDoc))
                {
                    return null;
                }

                var customAttributes = new CustomIdentAttributesFdt1(identDoc, innerRow.ProtocolID);

                // Returns null rather than an empty collection when the document defines no custom
                // attributes, so callers must check for null.
                if (!customAttributes.HasCustomAttributes)
                {
                    return null;
                }

                return customAttributes;
            }
        }

        /// <summary>
        /// Gets the subDeviceType stored as attribute in the tag fdt-xmltype
        /// </summary>
        public string SubDeviceType => innerRow.SubDeviceType;

        /// <summary>
        /// Gets a value indicating whether the FDT version of the DTM is a 1.2.x version.
        /// </summary>
        public bool SupportsFdt1Versions => GetFdtVersion().IsFdt12X;


        #endregion

        #region PRIVATE METHODS

        /// <summary>
        /// Builds the version from the four parts stored on the DTM info row; all four must be
        /// non-negative or System.Version throws.
        /// </summary>
        private FDTVersion GetFdtVersion()
        {
            FdtVersionRow version = innerRow.DeviceTypeRow.DTMInfoRow.FdtVersionRow;
            System.Version v = new System.Version(version.Major, version.Minor, version.Build, version.Revision);
            FDTVersion fdtVersion = new FDTVersion(v);

            return fdtVersion;
        }

        /// <summary>
        /// Returns an IdentAttribute object with regard to the currently used fdt identification document
        /// </summary>
        /// <param name="parentPath">The xml path to an element</param>
        /// <param name="attribute">The name of the returned IdentAttribute</param>
        /// <returns>A IdentAttribute instance</returns>
        private IdentAttribute GetIdentAttribute(string parentPath, string attribute)
        {
            // The typed document wins over the plain one, as in SupportLevel; an empty result
            // makes LoadXml throw.
            var identDoc = string.IsNullOrEmpty(this.FDTXmlType) ? this.FdtXml : this.FDTXmlType;
            var xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(identDoc);

            System.Xml.XmlNamespaceManager nsmgr = new System.Xml.XmlNamespaceManager(xmlDoc.NameTable);
            nsmgr.AddNamespace(Bmt.BmtNamespacePrefix, Bmt.BmtNamespace);
            nsmgr.AddNamespace(Catalog.CatNamespacePrefix, Catalog.CatNamespace);

            System.Xml.XmlNode allSelectedNodes = xmlDoc.SelectSingleNode(parentPath, nsmgr);

            // No matching element gives an empty value rather than null, so callers never see a
            // null attribute.
            if ((allSelectedNodes == null) || (allSelectedNodes.Attributes == null))
            {
                return new SimpleIdentAttribute(attribute, string.Empty);
            }

            // The custom attribute path is appended to the parent path, so parentPath must end
            // where that child path can follow directly.
            string customAttributePath = parentPath + ElementNames.CustomAttribute;

            // A custom attribute child takes precedence over the plain attribute, and the whole
            // document is handed on for regular expression matching.
            if (xmlDoc.SelectSingleNode(customAttributePath, nsmgr) != null)
            {
                return new RegExpIdentAttribute(parentPath, identDoc);
            }

            // The value is always read from the FdtType attribute, whatever the attribute
            // parameter names; that parameter only names the result.
            System.Xml.XmlAttribute attr = allSelectedNodes.Attributes[AttributeNames.FdtType];
            if (attr != null)
            {
                return new SimpleIdentAttribute(attribute, attr.Value);
            }

            return new SimpleIdentAttribute(attribute, string.Empty);
        }

        #endregion
    }
}
