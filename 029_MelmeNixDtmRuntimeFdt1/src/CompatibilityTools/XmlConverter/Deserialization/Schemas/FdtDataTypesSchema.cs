/*
 * Reads FDT 1.2 data-type XML fragments, passed in as strings, into runtime objects: bus
 * categories with their protocols, device classifications, communication data and errors, dataset
 * formats, documents and DTM version information. Most Parse methods return at once when their
 * fragment is null or empty. Otherwise they pull attributes and child fragments through the
 * inherited GetAttribute, GetAttributeToClass, GetElement and GetElements helpers, and hand each
 * child fragment to a private parser. Results go into objects or lists the caller supplies, or
 * into out parameters. The isMandatory flag on each lookup marks which attributes the document
 * must contain, and the Fdt element itself is rejected by this schema.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml.XPath;
using Fdt;
using Fdt.Dtm;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Exceptions;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Schemas
{
    /// <summary>
    /// Deserializer-Schema for Fdt 1.2
    /// </summary>
    internal class FdtDataTypesSchema : DeserializerSchemaBase<FdtDataTypesSchemaInfo>
    {
        /// <summary>
        /// CTOR
        /// </summary>
        public FdtDataTypesSchema()
        {
        }

        /// <summary>
        /// Parse 'Name' attribute
        /// </summary>
        /// <param name="optionalName"></param>
        /// <param name="parsedName"></param>
        /// <param name="isMandatory"></param>
        internal static void ParseNameAttribute(string optionalName, out string parsedName, bool isMandatory)
        {
            // The out parameter has to be assigned on every path, so it is cleared first; an empty
            // input then leaves the caller with null.
            parsedName = null;

            if (string.IsNullOrEmpty(optionalName))
            {
                return;
            }

            // The caller decides through isMandatory whether Name is required, so this one helper
            // serves both required and optional names.
            parsedName = GetAttributeToClass<string>(optionalName, "Name", isMandatory);
        }

        /// <summary>
        /// Parse attribute with @xsi:type
        /// </summary>
        /// <typeparam name="TDataType"></typeparam>
        /// <param name="xmlFragment"></param>
        /// <param name="type"></param>
        /// <param name="isMandatory"></param>
        /// <returns></returns>
        internal TDataType? GetAttributeWithPrefix<TDataType>(string xmlFragment, string type, bool isMandatory) 
            where TDataType : struct
        {
            // Unlike the class variant below, an empty fragment yields a value holding
            // default(TDataType) rather than null. For example it gives 0 for int, so the caller
            // cannot tell a missing fragment from a real zero.
            TDataType? defValue = new TDataType();

            if (string.IsNullOrEmpty(xmlFragment))
            {
                return defValue;
            }

            // The lookup key is the text @xsi:type=" followed by the Schema string of SchemaInfo,
            // a colon and the type name.
            return GetAttribute<TDataType>(xmlFragment, "@xsi:type=\"" + SchemaInfo.Schema + ":" + type, isMandatory);
        }

        /// <summary>
        /// Parse attribute
        /// </summary>
        /// <typeparam name="TDataType"></typeparam>
        /// <param name="xmlFragment"></param>
        /// <param name="type"></param>
        /// <param name="isMandatory"></param>
        /// <returns></returns>
        internal TDataType GetAttributeWithPrefixToClass<TDataType>(string xmlFragment, string type, bool isMandatory) 
            where TDataType : class
        {
            if (string.IsNullOrEmpty(xmlFragment))
            {
                // For reference types a missing fragment gives null, which the caller can tell
                // apart from a parsed value.
                return null;
            }

            return GetAttributeToClass<TDataType>(xmlFragment, "@xsi:type=\"" + SchemaInfo.Schema + ":" + type, isMandatory);
        }

        /// <summary>
        /// Parse 'BusCategories' element into given list
        /// </summary>
        /// <param name="optionalBusCategories"></param>
        /// <param name="parsedBusCategories"></param>
#pragma warning disable 612, 618
        internal void ParseBusCategoriesElement(string optionalBusCategories, FdtList<BusCategory> parsedBusCategories)
        {
            if (string.IsNullOrEmpty(optionalBusCategories))
            {
                return;
            }

            // Each BusCategory child becomes its own BusCategory, filled by
            // ParseSupportedProtocolsElement and appended in document order. Entries already in
            // the list are kept.
            foreach (string subXml in GetElements(optionalBusCategories, "BusCategory"))
            {
                BusCategory category = new BusCategory();
                ParseSupportedProtocolsElement(subXml, category);
                ((List<BusCategory>)parsedBusCategories).Add(category);
            }
        }
#pragma warning restore 612, 618

        /// <summary>
        /// Parse 'ClassificationIds' element
        /// </summary>
        /// <param name="optionalClassificationIds"></param>
        /// <param name="parsedClassifications"></param>
        internal void ParseClassificationIdsElement(string optionalClassificationIds, List<DeviceClassification> parsedClassifications)
        {
            if (string.IsNullOrEmpty(optionalClassificationIds))
            {
                return;
            }

            // DomainId is read once from the container and copied into every classification. When
            // it is absent, each classification keeps whatever DomainId a new DeviceClassification
            // has. Example: a DomainId on the container with three ClassificationId children gives
            // three entries that share that domain.
            var domainId = GetAttribute<DeviceClassification.ClassificationDomainId>(optionalClassificationIds, "DomainId", false);

            string[] subXml = GetElements(optionalClassificationIds, "ClassificationId");
            for (int i = 0; i < subXml.Length; i++)
            {
                DeviceClassification classification = new DeviceClassification();

                if (domainId != null)
                {
                    classification.DomainId = domainId.Value;
                }

                // Id is mandatory per child. A child is added only after its parse returns, so a
                // failing child is not added, while children added before it stay in the list.
                ParseClassificationIdElement(subXml[i], classification);
                parsedClassifications.Add(classification);
            }
        }

        /// <summary>
        /// Parse 'CommunicationData' element
        /// </summary>
        /// <param name="optionalCommunicationData"></param>
        /// <param name="parsedCommunicationData"></param>
        internal void ParseCommunicationDataElement(string optionalCommunicationData, out byte[] parsedCommunicationData)
        {
            // Starts as an empty array rather than null, so callers get a non-null result even
            // when the fragment is missing.
            parsedCommunicationData = new byte[0];

            if (string.IsNullOrEmpty(optionalCommunicationData))
            {
                return;
            }

            string communicationDataString = GetAttributeToClass<string>(optionalCommunicationData, "Data", true);

            // Each pair of hex digits becomes one byte, for example "0A1B" gives { 0x0A, 0x1B }.
            // The conversion rejects an odd length with FormatException and a non-hex pair with
            // ArgumentException.
            parsedCommunicationData = StringToByteArray(communicationDataString);
        }

        /// <summary>
        /// Parse 'CommunicationError' element
        /// </summary>
        /// <param name="optionalCommunicationError"></param>
        /// <param name="parsedCommunicationError"></param>
        internal void ParseCommunicationErrorElement(string optionalCommunicationError, CommunicationError parsedCommunicationError)
        {
            if (string.IsNullOrEmpty(optionalCommunicationError))
            {
                return;
            }

            // Both attributes are optional, and each call overwrites the property with whatever
            // the lookup returns.
            parsedCommunicationError.ErrorCode = GetAttributeToClass<string>(optionalCommunicationError, "ErrorCode", false);
            parsedCommunicationError.Description = GetAttributeToClass<string>(optionalCommunicationError, "Description", false);
        }

        /// <summary>
        /// Parse 'DataSetFormats' element
        /// </summary>
        /// <param name="optionalDatasetFormats"></param>
        /// <param name="parsedDatasetFormats"></param>
        internal void ParseDataSetFormatsElement(string optionalDatasetFormats, DatasetFormats parsedDatasetFormats)
        {
            if (string.IsNullOrEmpty(optionalDatasetFormats))
            {
                return;
            }

            // Supported formats are gathered in a separate list first. The filtered result then
            // replaces ReadSupported, so earlier content of ReadSupported is not merged in.
            FdtList<DatasetFormat> parsedReadSupportedDatasetFormats = new FdtList<DatasetFormat>();

            // DatasetFormats.Used
            string optionalUsedDatasetFormats = GetElement(optionalDatasetFormats, "Used");
            // The overload is chosen by the second argument. The DatasetFormats version sets Used,
            // while the list version at the loop below appends.
            ParseDatasetFormatElement(optionalUsedDatasetFormats, parsedDatasetFormats);

            // DatasetFormats.ReadSupported
            foreach (string subXml in GetElements(optionalDatasetFormats, "Supported"))
            {
                #pragma warning disable 612, 618
                ParseDatasetFormatElement(subXml, parsedReadSupportedDatasetFormats);
                #pragma warning restore 612, 618
            }
            // This runs even with no Supported children, in which case ReadSupported becomes
            // whatever GetValidList returns for an empty list.
            parsedDatasetFormats.ReadSupported = Fdt3DatatypeHelper.GetValidList(parsedReadSupportedDatasetFormats);

        }

        /// <summary>
        /// Parse 'DtmDeviceType' element
        /// </summary>
        /// <param name="optionalTypeInfo"></param>
        /// <param name="storage"></param>
        internal void ParseDtmDeviceTypeElement(string optionalTypeInfo, ITypeInfoProviderFdt1 storage)
        {
            if (string.IsNullOrEmpty(optionalTypeInfo))
            {
                return;
            }

            string planningString = GetAttributeToClass<string>(optionalTypeInfo, "PlanningString", false);
            int? standardTypeId = GetAttribute<int>(optionalTypeInfo, "StandardTypeId", false);

            ParseTypeInfoElement(GetElement(optionalTypeInfo, "Info"), storage);

            foreach (string subXml in GetElements(optionalTypeInfo, "ReferencedSupportedProtocols"))
            {
                ParseDeviceIconSetElement(subXml, default(DeviceIcon));
            }

            foreach (string subXml in GetElements(optionalTypeInfo, "SupportedProtocols"))
            {
                ParseFileElement(subXml, default(FileReference));
            }
        }



        /// <summary>
        /// Parse 'DtmDocuments' element
        /// </summary>
        /// <param name="optionalDocuments"></param>
        /// <param name="parsedDocuments"></param>
        internal void ParseDtmDocumentsElement(string optionalDocuments, FdtList<Document> parsedDocuments)
        {
            if (string.IsNullOrEmpty(optionalDocuments))
            {
                return;
            }

            // Each Document child is parsed into a fresh Document and appended only when parsing
            // succeeds. A child with none of Url, FileRef or File throws and stops the loop,
            // leaving earlier documents in the list.
            foreach (string subXml in GetElements(optionalDocuments, "Document"))
            {
                Document document = new Document();
                ParseFileOrUrlOrFileRefElement(subXml, document);
                ((List<Document>)parsedDocuments).Add(document);
            }
        }

        /// <summary>
        /// Parse 'Fdt' element
        /// </summary>
        /// <param name="optionalFdt"></param>
        /// <param name="parsedFdt"></param>
        [Obsolete]
        internal override void ParseFdtElement<TDataType>(string optionalFdt, TDataType parsedFdt)
        {
            // Throws NotSupportedException for any input, so an Fdt element must not be routed to
            // this schema.
            throw new NotSupportedException(RuntimeFrameResources.NotSupportedExceptionNoFdtElementInFdtDataTypesSchema);
        }

        /// <summary>
        /// Parse 'VersionInformation' element
        /// </summary>
        /// <param name="optionalVersionInformation"></param>
        /// <param name="parsedVersionInformation"></param>
        internal void ParseVersionInformationElement(string optionalVersionInformation, DtmInfo parsedVersionInformation)
        {
            if (string.IsNullOrEmpty(optionalVersionInformation))
            {
                return;
            }

            // Name is mandatory; Vendor and Version are optional.
            string dtmName = GetAttributeToClass<string>(optionalVersionInformation, "Name", true);
            string dtmVender = GetAttributeToClass<string>(optionalVersionInformation, "Vendor", false);
            string dtmVersion = GetAttributeToClass<string>(optionalVersionInformation, "Version", false);

            parsedVersionInformation.Name = dtmName;
            parsedVersionInformation.Vendor = dtmVender;
            // Version text goes through System.Version parsing: "1.2.3" becomes 1.2.3, while a
            // single number such as "1" or non-numeric text throws. A missing Version leaves null.
            parsedVersionInformation.Version = dtmVersion != null ? new Version(dtmVersion) : null;
        }

        private static void ParseTypeInfoElement(string optionalTypeInfo, ITypeInfoProviderFdt1 storage)
        {
            if (string.IsNullOrEmpty(optionalTypeInfo))
            {
                return;
            }
        }

        /// <summary>
        /// Sets only Id from the mandatory attribute. If the lookup yields null, reading .Value
        /// throws InvalidOperationException.
        /// </summary>
        private static void ParseClassificationIdElement(string optionalClassificationId, DeviceClassification parsedClassificationId)
        {
            if (string.IsNullOrEmpty(optionalClassificationId))
            {
                return;
            }

            // mandatory
            parsedClassificationId.Id = GetAttribute<DeviceClassification.ClassificationId>(optionalClassificationId, "Id", true).Value;

            // DeviceClassification.NetclassId is not part of FDT 1.2
        }

        /// <summary>
        /// Reads the mandatory Type attribute into CommunicationType; ProtocolId and ProtocolName
        /// are set by the caller, ParseSupportedProtocolsElement.
        /// </summary>
        private static void ParseBusCategoryElement(string optionalBusCategory, BusCategory parsedBusCategory)
        {
            if (string.IsNullOrEmpty(optionalBusCategory))
            {
                return;
            }
            parsedBusCategory.CommunicationType = GetAttribute<BusCategory.CategoryType>(optionalBusCategory, "Type", true).Value;
        }

        /// <summary>
        /// List overload: each call appends one DatasetFormat built from the mandatory Id. Id must
        /// be GUID text, or new Guid throws FormatException.
        /// </summary>
        private static void ParseDatasetFormatElement(string optionalDatasetFormat, FdtList<DatasetFormat> parsedDatasetFormats)
        {
            if (string.IsNullOrEmpty(optionalDatasetFormat))
            {
                return;
            }

            string id = GetAttributeToClass<string>(optionalDatasetFormat, "Id", true);
            ((List<DatasetFormat>)parsedDatasetFormats).Add(new DatasetFormat(new Guid(id)));

#pragma warning disable 612, 618
            // DatasetFormat.ChangeDataTypeSupport is not part of FDT 1.2
#pragma warning restore 612, 618
        }

        /// <summary>
        /// Single-value overload: replaces Used with the format built from Id, under the same GUID
        /// rule as the list overload.
        /// </summary>
        private static void ParseDatasetFormatElement(string optional, DatasetFormats parsedDatasetFormat)
        {
            if (string.IsNullOrEmpty(optional))
            {
                return;
            }

            string id = GetAttributeToClass<string>(optional, "Id", true);
            parsedDatasetFormat.Used = new DatasetFormat(new Guid(id));

#pragma warning disable 612, 618
            // DatasetFormat.ChangeDataTypeSupport is not part of FDT 1.2
#pragma warning restore 612, 618
        }

        private static void ParseFileElement(string optionalFile, FileReference parsedFile)
        {
            if (string.IsNullOrEmpty(optionalFile))
            {
                return;
            }

            // The first seven characters of Name are dropped before the FileInfo is built. A name
            // shorter than seven characters makes Substring throw ArgumentOutOfRangeException.
            string name = GetAttributeToClass<string>(optionalFile, "Name", true);
            parsedFile.SetPath(new FileInfo(name.Substring(7)));
        }

        private static void ParseDeviceIconSetElement(string optionalDeviceIconSet, DeviceIcon parsedDeviceIconSet)
        {
            if (string.IsNullOrEmpty(optionalDeviceIconSet))
            {
                return;
            }

            // Same seven-character rule as ParseFileElement, applied to the icon path.
            string name = GetAttributeToClass<string>(optionalDeviceIconSet, "Name", true);
            parsedDeviceIconSet.Path = new FileInfo(name.Substring(7));
        }

        private static void ParseDocumentElement(string optionalDocument, Document parsedDocument)
        {
            if (string.IsNullOrEmpty(optionalDocument))
            {
                return;
            }

            // Path and File are joined with a backslash; File is optional, and a null value adds
            // nothing after the backslash. For example, Path C:\Docs and File manual.pdf give
            // C:\Docs\manual.pdf. new Uri needs an absolute path or URI, otherwise it throws
            // UriFormatException.
            string path = GetAttributeToClass<string>(optionalDocument, "Path", true) + "\\" + GetAttributeToClass<string>(optionalDocument, "File", false);
            parsedDocument.PathOrUrl = new Uri(path);
        }

        private static void ParseUrlElement(string optionalUrl, Document parsedDocument)
        {
            if (string.IsNullOrEmpty(optionalUrl))
            {
                return;
            }
            // Url is mandatory and must be an absolute URI, or new Uri throws UriFormatException.
            parsedDocument.PathOrUrl = new Uri(GetAttributeToClass<string>(optionalUrl, "Url", true));
        }
        private static void ParseFileRefElement(string optionalFileRef, Document parsedDocument)
        {
            if (string.IsNullOrEmpty(optionalFileRef))
            {
                return;
            }

            // Drops the first seven characters of Name, as for file elements, then requires the
            // rest to form an absolute URI.
            parsedDocument.PathOrUrl = new Uri(GetAttributeToClass<string>(optionalFileRef, "Name", true).Substring(7));
        }


        private static void ParseFileOrUrlOrFileRefElement(string optionalElement, Document parsedDocument)
        {
            if (string.IsNullOrEmpty(optionalElement))
            {
                return;
            }

            // mandatory
            parsedDocument.Label = GetAttributeToClass<string>(optionalElement, "Label", true);
            parsedDocument.Help = GetAttributeToClass<string>(optionalElement, "Help", false);
            // Label and Classification are mandatory and Help is optional. Classification must
            // parse to a DocumentClassification value before .Value is read.
            parsedDocument.Classification = GetAttribute<Document.DocumentClassification>(optionalElement, "Classification", true).Value;

            // create culture information out of windows LCID
            int? lcid = GetAttribute<int>(optionalElement, "LCID", false);
            if (lcid != null)
            {
                // A Windows LCID becomes a culture name, for example 1033 gives "en-US". An LCID
                // the system does not know throws CultureNotFoundException, and without LCID the
                // Language is left untouched.
                parsedDocument.Language = new CultureInfo(lcid.Value).Name;
            }

            // The child is chosen by searching the raw fragment text: Url first, then FileRef,
            // then File, so the first match in that order wins when several are present. The
            // trailing space means "<FileRef " never counts as "<File ", and only start tags
            // written with at least one attribute are found.
            if (optionalElement.Contains("<Url "))
            {
                ParseUrlElement(GetElement(optionalElement, "Url"), parsedDocument);
            }
            else if (optionalElement.Contains("<FileRef "))
            {
                ParseFileRefElement(GetElement(optionalElement, "FileRef"), parsedDocument);
            }
            else if (optionalElement.Contains("<File "))
            {
                ParseDocumentElement(GetElement(optionalElement, "File"), parsedDocument);
            }
            else
            {
                // With no recognised child the document cannot get a PathOrUrl, so parsing fails
                // here instead of returning a half-filled Document.
                throw new Fdt12DeserializerException(RuntimeFrameResources.Fdt1DeserializerExceptionRequiredAttributeIsMissing);
            }
        }

        private void ParseSupportedProtocolsElement(string optionalSupportedProtocols, BusCategory parsedBusCategory)
        {
            if (string.IsNullOrEmpty(optionalSupportedProtocols))
            {
                return;
            }

            // protocol id
            string protocolId = GetAttributeToClass<string>(optionalSupportedProtocols, "ReferencedPredefinedProtocolId", true);
            // The mandatory protocol id must be GUID text, or new Guid throws FormatException
            // before any other field is set.
            parsedBusCategory.ProtocolId = new Guid(protocolId);

            // protocol name
            parsedBusCategory.ProtocolName = GetAttributeToClass<string>(optionalSupportedProtocols, "ProtocolName", false);

            // The nested BusCategory element supplies CommunicationType on the same object, after
            // ProtocolId and ProtocolName are already set.
            string optionalBusCategoryElement = GetElement(optionalSupportedProtocols, "BusCategory");
            ParseBusCategoryElement(optionalBusCategoryElement, parsedBusCategory);

            string optionalProtocolSupportInformationElement = GetElement(optionalSupportedProtocols, "ProtocolSupportInformation");
            ParseProtocolSupportInformationElement(optionalProtocolSupportInformationElement, parsedBusCategory);
        }

        private static void ParseProtocolSupportInformationElement(string optionalProtocolSupportInformation, BusCategory parsedBusCategory)
        {
            if (string.IsNullOrEmpty(optionalProtocolSupportInformation))
            {
                return;
            }

            // mandatory
            GetAttributeToClass<string>(optionalProtocolSupportInformation, "Path", true);
            // optional
            GetAttributeToClass<string>(optionalProtocolSupportInformation, "File", false);
        }

        internal struct DeviceIcon
        {
            private FileInfo _path;
            private FileInfo GetPath() => _path;
            internal FileInfo Path { set => _path = value; }
        }

        private struct FileReference
        {
            private FileInfo _path;
            private FileInfo GetPath() => _path;
            internal void SetPath(FileInfo value) => _path = value;
        }
    }
}
