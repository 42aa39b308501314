namespace MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.Deserialization.Schemas
{
    using Fdt;
    using Fdt.Dtm;
    using Fdt.Dtm.Network;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;
    using System.IO;
    using MelmeNix.Runtime.ComponentImplementation.Utilities;
    using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.Deserialization.Exceptions;
    using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.SchemaInfo;
    using MelmeNix.Runtime.Resources;

    /// <summary>
    /// Deserializer for FDT data types schema.
    /// </summary>
    internal class FdtDataTypesSchema : DeserializerSchemaBase<FdtDataTypesSchemaInfo>
    {
        /// <summary>
        /// Parses the name attribute.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="name">The name.</param>
        /// <param name="required">if set to <c>true</c> [required].</param>
        internal static void ParseNameAttribute(string element, out string name, bool required)
        {
            // The out value is null whenever the element is null or empty, so callers can tell a
            // missing element from a missing attribute only by the required flag.
            name = null;

            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            name = GetAttributeToClass<string>(element, "fdt:name", required);
        }

        /// <summary>
        /// Parses the attributes with types.
        /// </summary>
        /// <typeparam name="TDataType">The type of the data type.</typeparam>
        /// <param name="element">The element.</param>
        /// <param name="name">The name.</param>
        /// <param name="required">If the value is required.</param>
        /// <returns>Parsed value or default when type is a class or value not specified, otherwise an exception is raised.</returns>
        internal TDataType? GetAttributeWithPrefix<TDataType>(string element, string name, bool required) where TDataType : struct
        {
            // The fallback is a nullable holding default(TDataType), not null, so an empty element
            // yields zero or the first enum value rather than "absent".
            var value = new TDataType?(new TDataType());

            if (string.IsNullOrEmpty(element))
            {
                return value;
            }

            // The attribute name is built in the namespace-qualified "{namespace}name" form from
            // the schema info, so only attributes in that namespace match.
            return GetAttribute<TDataType>(element, "{" + SchemaInfo.Schema + "}" + name, required);
        }

        /// <summary>
        /// Parses the type with prefix to internal class.
        /// </summary>
        /// <typeparam name="TDataType">The type of the data type.</typeparam>
        /// <param name="element">The element.</param>
        /// <param name="name">The name.</param>
        /// <param name="required">If the value is required.</param>
        /// <returns>Parsed value or default when type is a value type or value not specified, otherwise an exception is raised.</returns>
        internal TDataType GetAttributeWithPrefixToClass<TDataType>(string element, string name, bool required)
            where TDataType : class
        {
            // An empty element returns null here, unlike the value-type variant, which returns a
            // default value.
            if (string.IsNullOrEmpty(element))
            {
                return null;
            }

            return GetAttributeToClass<TDataType>(element, "{" + SchemaInfo.Schema + "}" + name, required);
        }

        /// <summary>
        /// Parses the bus categories element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="busCategories">The bus categories.</param>
        internal void ParseBusCategoriesElement(string element, FdtList<BusCategory> busCategories)
        {
            // Nothing is added when the element is null or empty; existing entries in the list are
            // kept.
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            string[] busCategoriesStrings = GetElements(element, "BusCategory");

            foreach (var busCategoryString in busCategoriesStrings)
            {
                var busCategory = new BusCategory();
                // Each entry is filled before it is added, so a parse exception leaves the list
                // without a half-built category.
                this.ParseBusCategoryElement(busCategoryString, busCategory);

                busCategories.Add(busCategory);
            }
        }

        /// <summary>
        /// Parses the classification ids element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="deviceClassifications">The device classifications.</param>
        internal void ParseClassificationIdsElement(string element, List<DeviceClassification> deviceClassifications)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            /* Get the domain information.
             * Device type DTMs should have a domain id to differentiate their types. */
            var domainId = GetAttribute<DeviceClassification.ClassificationDomainId>(element, "classificationDomainId", false);

            // Every classification entry shares the single domain id read from the outer element.
            var elements = GetElements(element, "ClassificationId");

            for (int i = 0; i < elements.Length; i++)
            {
                var deviceClassification = new DeviceClassification();

                /* Get the domain which is valid for all entries in this DMTL xml. */
                if (domainId != null)
                {
                    deviceClassification.DomainId = domainId;
                }

                ParseClassificationIdElement(elements[i], deviceClassification);

                deviceClassifications.Add(deviceClassification);
            }
        }

        /// <summary>
        /// Parses the communication data element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="bytes">The bytes.</param>
        internal void ParseCommunicationDataElement(string element, out byte[] bytes)
        {
            // The out array is empty rather than null when there is no element, so callers can use
            // its length directly.
            bytes = new byte[0];

            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            // The attribute is required, so an element without byteArray raises instead of
            // returning an empty array.
            string bytesString = GetAttributeToClass<string>(element, "byteArray", true);

            bytes = SchemaBase<FdtDataTypesSchemaInfo>.StringToByteArray(bytesString);
        }

        /// <summary>
        /// Parses the communication error element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="error">The error.</param>
        internal void ParseCommunicationErrorElement(string element, CommunicationError error)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            error.ErrorCode = GetAttributeToClass<string>(element, "errorCode", false);
            // The description is read from the "descriptor" attribute; both values stay null when
            // the attributes are absent.
            error.Description = GetAttributeToClass<string>(element, "descriptor", false);
        }

        /// <summary>
        /// Parses the data set formats element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="datasetFormats">The dataset formats.</param>
        internal void ParseDataSetFormatsElement(string element, DatasetFormats datasetFormats)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var supported = new FdtList<DatasetFormat>();

            // The current format is written straight onto the target, while supported formats are
            // collected first and passed through the helper before assignment.
            ParseCurrentElement(GetElement(element, "Current"), datasetFormats);
            // Any number of Supported elements is accepted, including none.
            var supportedElements = GetElements(element, "Supported");

            foreach (var supportedElement in supportedElements)
            {
                ParseSupportedElement(supportedElement, supported);
            }

            // NOTE: We do not want to change the implementation interface because writing datasets is currently not supported by DTM's.
            datasetFormats.ReadSupported = FdtDatatypeHelper.GetValidList(supported);
        }

        /// <summary>
        /// Parses the DTM device type element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="fdt12XTypeInfoProvider">The FDT12x type information provider.</param>
        internal void ParseDtmDeviceTypeElement(string element, Fdt12xTypeInfoProvider fdt12XTypeInfoProvider)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var deviceTypeId = GetAttributeToClass<string>(element, "dtmDevTypeID", false);
            // The id and version are read but not stored; only version information, icons and
            // bitmaps are parsed further.
            var deviceTypeVersion = GetAttribute<int>(element, "dtmDevTypeIDVersion", false);

            ParseVersionInformationElement(GetElement(element, "VersionInformation"), fdt12XTypeInfoProvider);

            var deviceIcons = GetElements(element, "DeviceIcon");

            foreach (var deviceIconString in deviceIcons)
            {
                // Icons and bitmaps are value types created per entry and then dropped, so parsing
                // them only validates their path attributes.
                var deviceIcon = new DeviceIcon();
                ParseDeviceIconElement(deviceIconString, deviceIcon);
            }

            var deviceBitmaps = GetElements(element, "DeviceBitmap");

            foreach (var deviceBitmapString in deviceBitmaps)
            {
                var deviceBitmap = new DeviceBitmap();
                ParseDeviceBitmapElement(deviceBitmapString, deviceBitmap);
            }
        }

        /// <summary>
        /// Parses the DTM documents element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="documents">The documents.</param>
        internal void ParseDtmDocumentsElement(string element, FdtList<Document> documents)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            string[] dtmDocumentStrings = GetElements(element, "DtmDocument");

            foreach (var dtmDocumentString in dtmDocumentStrings)
            {
                var document = new Document();
                ParseDtmDocumentElement(dtmDocumentString, document);

                documents.Add(document);
            }
        }

        /// <summary>
        /// Parses the FDT element in a specific implementation.
        /// </summary>
        /// <typeparam name="TDataType">The type of the data type.</typeparam>
        /// <param name="element">The element.</param>
        /// <param name="input">The input.</param>
        internal override void ParseFdtElement<TDataType>(string element, TDataType input)
        {
            throw new NotSupportedException(RuntimeFrameResources.NotSupportedExceptionNoFdtElementInFdtDataTypesSchema);
        }

        /// <summary>
        /// Parses the version information element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="dtmInfo">The DTM information.</param>
        internal void ParseVersionInformationElement(string element, DtmInfo dtmInfo)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            // Name is required while vendor and version are optional.
            var dtmName = GetAttributeToClass<string>(element, "name", true);
            var vendor = GetAttributeToClass<string>(element, "vendor", false);
            var version = GetAttributeToClass<string>(element, "version", false);

            /* Initialize basic dtm information. */
            dtmInfo.Name = dtmName;
            dtmInfo.Vendor = vendor;
            // Version requires a parsable string such as "1.2.3"; a missing version attribute
            // leaves the version null.
            dtmInfo.Version = version != null ? new Version(version) : null;
        }

        /// <summary>
        /// Parses the version information element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="fdt12XTypeInfoProvider">The FDT12x type information provider.</param>
        private static void ParseVersionInformationElement(string element, Fdt12xTypeInfoProvider fdt12XTypeInfoProvider)
        {
            // The type-info overload only checks for an empty element and fills nothing.
            if (string.IsNullOrEmpty(element))
            {
            }
        }

        /// <summary>
        /// Parses the classification identifier element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="deviceClassification">The device classification.</param>
        private static void ParseClassificationIdElement(string element, DeviceClassification deviceClassification)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var classificationId = GetAttribute<DeviceClassification.ClassificationId>(element, "classificationId", true);

            // The attribute is required, so Value is read without a null check.
            deviceClassification.Id = classificationId.Value;
        }

        /// <summary>
        /// Parses the communication type entire element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="busCategory">The bus category.</param>
        private static void ParseCommunicationTypeEntryElement(string element, BusCategory busCategory)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var communicationType = GetAttribute<BusCategory.CategoryType>(element, "communicationType", true);

            // The attribute is required, so Value is read without a null check.
            busCategory.CommunicationType = communicationType.Value;
        }

        /// <summary>
        /// Parses the current element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="datasetFormats">The dataset formats.</param>
        private static void ParseCurrentElement(string element, DatasetFormats datasetFormats)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var dataSetId = GetAttributeToClass<string>(element, "dataSetID", true);

            // dataSetID must be in a format Guid accepts, otherwise the constructor throws.
            datasetFormats.Used = new DatasetFormat(new Guid(dataSetId));
        }

        /// <summary>
        /// Parses the device bitmap element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="deviceBitmap">The device bitmap.</param>
        private static void ParseDeviceBitmapElement(string element, DeviceBitmap deviceBitmap)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var bitmapFile = GetAttributeToClass<string>(element, "path", true);
            // The first seven characters are cut off as a fixed-length prefix of the path
            // attribute, so the attribute must have at least seven characters or Substring throws.
            deviceBitmap.Path = new FileInfo(bitmapFile.Substring(7));
        }

        /// <summary>
        /// Parses the device icon element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="deviceIcon">The device icon.</param>
        private static void ParseDeviceIconElement(string element, DeviceIcon deviceIcon)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var iconFile = GetAttributeToClass<string>(element, "path", true);
            deviceIcon.Path = new FileInfo(iconFile.Substring(7));
        }

        /// <summary>
        /// Parses the document exe element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="document">The document.</param>
        private static void ParseDocumentExeElement(string element, Document document)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var file = GetAttributeToClass<string>(element, "file", true);
            var parameters = GetAttributeToClass<string>(element, "parameters", false);

            // With no parameters attribute this still appends a trailing space, since
            // concatenating null yields an empty string.
            var executablePath = file + " " + parameters;
            document.PathOrUrl = new Uri(executablePath);
        }

        /// <summary>
        /// Parses the document file element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="document">The document.</param>
        private static void ParseDocumentFileElement(string element, Document document)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var filePath = GetAttributeToClass<string>(element, "file", true);
            document.PathOrUrl = new Uri(filePath);
        }

        /// <summary>
        /// Parses the document URL element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="document">The document.</param>
        private static void ParseDocumentUrlElement(string element, Document document)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var urlPath = GetAttributeToClass<string>(element, "url", true);
            // Unlike icon paths, the url attribute holds the whole absolute address, scheme included.
            document.PathOrUrl = new Uri(urlPath);
        }

        /// <summary>
        /// Parses the DTM document element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="document">The document.</param>
        private static void ParseDtmDocumentElement(string element, Document document)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var label = GetAttributeToClass<string>(element, "label", true);
            var help = GetAttributeToClass<string>(element, "help", false);
            var classification = GetAttribute<Document.DocumentClassification>(element, "documentClassification", true);
            // The language id is an optional culture number; the culture is set only when it is
            // present.
            var languageId = GetAttribute<int>(element, "documentLanguageId", false);

            document.Label = label;
            document.Help = help;
            document.Classification = classification.Value;

            if (languageId != null)
            {
                document.Language = new CultureInfo(languageId.Value);
            }

            // The choice goes by substring search over the raw element text, checked in this
            // order: file, then URL, then executable, so a label or help text containing one of
            // these words can steer it.
            if (element.Contains("DocumentFile"))
            {
                ParseDocumentFileElement(GetElement(element, "DocumentFile"), document);
            }
            else if (element.Contains("DocumentUrl"))
            {
                ParseDocumentUrlElement(GetElement(element, "DocumentUrl"), document);
            }
            else if (element.Contains("DocumentExe"))
            {
                ParseDocumentExeElement(GetElement(element, "DocumentExe"), document);
            }
            else
            {
                // A document with none of the three link kinds is rejected.
                throw new Fdt12DeserializerException(RuntimeFrameResources.Fdt1DeserializerExceptionRequiredAttributeIsMissing);
            }
        }

        /// <summary>
        /// Parses the physical layer element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="busCategory">The bus category.</param>
        private static void ParsePhysicalLayerElement(string element, BusCategory busCategory)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var physicalLayerId = GetAttributeToClass<string>(element, "physicalLayer", true);
            // Both values are read, so a missing physicalLayer attribute still raises, but neither
            // is stored on the bus category.
            var physicalLayerName = GetAttributeToClass<string>(element, "physicalLayerName", false);
        }

        /// <summary>
        /// Parses the supported element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="supported">The supported.</param>
        private static void ParseSupportedElement(string element, FdtList<DatasetFormat> supported)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var dataSetId = GetAttributeToClass<string>(element, "dataSetID", true);

            supported.Add(new DatasetFormat(new Guid(dataSetId)));
        }

        /// <summary>
        /// Parses the bus category element.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <param name="busCategory">The bus category.</param>
        private void ParseBusCategoryElement(string element, BusCategory busCategory)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            var busCategoryString = GetAttributeToClass<string>(element, "busCategory", true);
            // busCategory must be a GUID string, otherwise the constructor throws.
            busCategory.ProtocolId = new Guid(busCategoryString);

            busCategory.ProtocolName = GetAttributeToClass<string>(element, "busCategoryName", false);

            ParseCommunicationTypeEntryElement(GetElement(element, "CommunicationTypeEntry"), busCategory);
            ParsePhysicalLayerElement(GetElement(element, "PhysicalLayer"), busCategory);
        }

        /// <summary>
        /// Device icon parser element.
        /// </summary>
        [SuppressMessage("Microsoft.StyleCop.CSharp.DocumentationRules", "SA1600:ElementsMustBeDocumented", Justification = "Reviewed. Suppression is OK here.")]
        internal struct DeviceIcon
        {
            /// <summary>
            /// Gets or sets the path.
            /// </summary>
            [SuppressMessage("Microsoft.StyleCop.CSharp.DocumentationRules", "SA1600:ElementsMustBeDocumented", Justification = "Reviewed. Suppression is OK here.")]
            internal FileInfo Path { private get; set; }
        }

        /// <summary>
        /// Device bitmap parser element.
        /// </summary>
        [SuppressMessage("Microsoft.StyleCop.CSharp.DocumentationRules", "SA1600:ElementsMustBeDocumented", Justification = "Reviewed. Suppression is OK here.")]
        private struct DeviceBitmap
        {
            /// <summary>
            /// Gets or sets the path.
            /// </summary>
            [SuppressMessage("Microsoft.StyleCop.CSharp.DocumentationRules", "SA1600:ElementsMustBeDocumented", Justification = "Reviewed. Suppression is OK here.")]
            internal FileInfo Path { private get; set; }
        }
    }
}
