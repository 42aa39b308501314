/*
 * Collects device identification data for DTM device types in two phases and stores it as rows in
 * the DTM catalog dataset. RegisterDeviceType runs once per device type. For each bus protocol of
 * the row it asks the IDtmInfoReader for identification XML and queues the result in
 * _deviceIdentInfos. BuildDeviceIdentification runs afterwards. It transforms each queued XML,
 * except for Base category DTMs whose XML is kept as is, splits documents that hold several
 * entries, adds one DeviceIdentification row per entry and then empties the queue. Errors are
 * logged through the inherited LogEvent and are not rethrown.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;
using Fdt.Dtm;
using Fdt.Dtm.Container;
using MelmeNix.Runtime;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime.Utilities.Fdt1;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    /// <summary>
    /// Reads all device identification nodes from a given device type XML root node
    /// and writes the information about the device identification(s) into the database, on request by the client 
    /// </summary>
    internal class Fdt121DeviceIdentificationBuilder : BaseAspects
    {
        /// <summary>
        /// Catalog that receives the DeviceIdentification rows. BuildDeviceIdentification also uses
        /// its DeviceType table to check that a queued row is still present.
        /// </summary>
        readonly DTMCatalogDataset _dtmCatalog;
        readonly IDtmInfoReader _dtmInfoReader;
        /// <summary>
        /// Filled by RegisterDeviceType and drained by BuildDeviceIdentification. It holds one
        /// entry per device type and protocol whose identification request succeeded.
        /// </summary>
        readonly List<Fdt121DeviceIdentificationInfo> _deviceIdentInfos;
        /// <summary>
        /// Schema path passed to the FDT 1.2.1 transformation of non-Base entries.
        /// </summary>
        readonly string _fdtXmlSchemaPath;

        public Fdt121DeviceIdentificationBuilder(BaseAspects baseAspects, string fdtXmlSchemaPath,
                                                 DTMCatalogDataset catalogDataset, IDtmInfoReader dtmInfoReader)
            : base(baseAspects)
        {
            _fdtXmlSchemaPath = fdtXmlSchemaPath;
            _dtmCatalog = catalogDataset;
            _dtmInfoReader = dtmInfoReader;
            _deviceIdentInfos = new List<Fdt121DeviceIdentificationInfo>();
        }

        /// <summary>
        /// Queues identification info for one device type and writes nothing to the catalog.
        /// Non-Base DTMs are queried once per required protocol and Base DTMs once per supported
        /// protocol; the two branches pass false and true to the protocol lookup. An exception
        /// stops the remaining protocols of this device type, but entries queued before it stay and
        /// are still built later.
        /// </summary>
        public void RegisterDeviceType(DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode dtmInformation,
                                       XmlElement dtmDeviceType, XmlNamespaceManager namespaceManager,
                                       DtmCategory dtmType, FDTVersion supportedFdtVersion)
        {
            try
            {
                if (dtmType != DtmCategory.Base)
                {
                    foreach (var busProtocol in deviceTypeRow.GetRequiredProtocolsRows())
                    {
                        string protocolId = XmlFunctions.GetMatchingBusProtocolIdStringFromDtmInformationXml(
                            busProtocol.ProtocolID, false, dtmInformation, namespaceManager);
                        RetrieveDeviceIdentificationInfo(deviceTypeRow, dtmDeviceType, dtmType, protocolId,
                                                         supportedFdtVersion);
                    }
                }
                else
                {
                    foreach (var busProtocol in deviceTypeRow.GetSupportedProtocolsRows())
                    {
                        string protocolId = XmlFunctions.GetMatchingBusProtocolIdStringFromDtmInformationXml(
                            busProtocol.ProtocolID, true, dtmInformation, namespaceManager);
                        RetrieveDeviceIdentificationInfo(deviceTypeRow, dtmDeviceType, dtmType, protocolId,
                                                         supportedFdtVersion);
                    }
                }
            }
            catch (DirectoryNotFoundException ex)
            {
                // A DirectoryNotFoundException is logged with its bare message, without the device
                // ident prefix or the exception object.
                LogEvent(LogEventTypeEnum.exception, ex.Message);
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, DtmCatalogResources.LogExceptionErrorBuildingDeviceIdent + ex.Message, ex);
            }
        }

        /// <summary>
        /// Writes the queued entries into the catalog, so it must run after the RegisterDeviceType
        /// calls whose results it should include. Each entry has its own try block, so one failing
        /// entry, for example with unparsable XML or a protocol id that is not a GUID, is logged
        /// and the rest continue.
        /// </summary>
        public void BuildDeviceIdentification()
        {
            try
            {
                foreach (var deviceIdentInfo in _deviceIdentInfos)
                {
                    try
                    {
                        // skip Device Identification Information if DeviceType is not in the database
                        if (_dtmCatalog.DeviceType.All(d => d != deviceIdentInfo.DeviceTypeRow))
                        {
                            continue;
                        }

                        string transformedXml = TransformDeviceIdentificationXml(deviceIdentInfo);

                        // An empty result means the transformation failed and has already been
                        // logged.
                        if (string.IsNullOrEmpty(transformedXml))
                        {
                            continue;
                        }

                        CreateDeviceIdentification(deviceIdentInfo, transformedXml);
                    }
                    catch (Exception ex)
                    {
                        // Placeholder for the log text when the failing entry has no usable device
                        // type name.
                        string typeName = "???";
                        if (deviceIdentInfo != null && deviceIdentInfo.DeviceTypeRow != null && !string.IsNullOrEmpty(deviceIdentInfo.DeviceTypeRow.Name))
                        {
                            typeName = deviceIdentInfo.DeviceTypeRow.Name;
                        }
                        LogEvent(LogEventTypeEnum.exception, string.Format(CultureInfo.InvariantCulture, "Build Device Identification Information failed for DTM {0}.", typeName), ex);
                    }
                }

                // Clearing after the pass keeps a later call from adding the same rows again. If
                // the outer catch is reached instead, the queue keeps its entries.
                _deviceIdentInfos.Clear();
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, "Build Device Identification Information failed.", ex);
            }
        }

        /// <summary>
        /// Asks the reader for the identification XML of one device type element and protocol. An
        /// entry is queued only when the reader reports ok and returns non-empty XML. When ok is
        /// false the method returns without logging; null and empty results are logged with
        /// separate messages; exceptions are logged and nothing is queued.
        /// </summary>
        void RetrieveDeviceIdentificationInfo(DTMCatalogDataset.DeviceTypeRow deviceTypeRow,
                                              XmlElement dtmDeviceType, DtmCategory dtmType, string protocolId,
                                              FDTVersion supportedFdtVersion)
        {
            string deviceIdentificationInformationXml;
            try
            {
                bool ok;
                deviceIdentificationInformationXml = _dtmInfoReader.GetDeviceIdentification(dtmDeviceType.OuterXml, protocolId, supportedFdtVersion, out ok);
                if (!ok) { return; }
            
                if (string.IsNullOrEmpty(deviceIdentificationInformationXml))
                {
                    string nullOrEmptyCauseString = deviceIdentificationInformationXml == null ?
                        DtmCatalogResources.LogExceptionDeviceIdentInfoRequestDtmReturnedNull :
                        DtmCatalogResources.LogExceptionDeviceIdentInfoRequestDtmReturnedEmptyString;
                    string message = DtmCatalogResources.LogExceptionErrorBuildingDeviceIdent + nullOrEmptyCauseString;
                    LogEvent(LogEventTypeEnum.exception, message);
                    return;
                }
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, DtmCatalogResources.LogExceptionErrorBuildingDeviceIdent + ex.Message, ex);
                return;
            }

            // A missing subDeviceType attribute becomes an empty string, never null.
            var subDeviceTypeNode = dtmDeviceType.GetAttributeNode("subDeviceType");
            string subDeviceTypeString = subDeviceTypeNode != null ? subDeviceTypeNode.Value : string.Empty;

            var identInfo = new Fdt121DeviceIdentificationInfo(deviceTypeRow, dtmType, protocolId, subDeviceTypeString, deviceIdentificationInformationXml);
            _deviceIdentInfos.Add(identInfo);
        }

        /// <summary>
        /// Returns the XML that is stored as the row's FDTXmlType. Base entries are returned
        /// unchanged and others go through DtmIdentTransformer. An exception or an empty result
        /// yields an empty string, after the error is logged together with the raw input XML at
        /// intern level.
        /// </summary>
        string TransformDeviceIdentificationXml(Fdt121DeviceIdentificationInfo identInfo)
        {
            if (identInfo.DtmType == DtmCategory.Base)
            {
                // BTM has already FDT 1.1 conform device ident, no Transformation 
                return identInfo.DeviceIdentificationInformationXml;
            }

            // transform device ident according to FDT 1.2.1
            var interfaceTransformer = new DtmIdentTransformer(this);
            string transformedInterfaceXml = string.Empty;
            try
            {
                transformedInterfaceXml = interfaceTransformer.TransformAccordingFdt121(
                    identInfo.DeviceIdentificationInformationXml, identInfo.ProtocolId, _fdtXmlSchemaPath);
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, ex.Message);
            }

            // did the transformation fail?
            if (string.IsNullOrEmpty(transformedInterfaceXml))
            {
                LogEvent(LogEventTypeEnum.exception, DtmCatalogResources.LogExceptionTransformingDeviceIdentificationInformationFailed);
                LogEvent(LogEventTypeEnum.intern, identInfo.DeviceIdentificationInformationXml);
            }

            return transformedInterfaceXml;
        }

        /// <summary>
        /// Parses the transformed XML and adds one DeviceIdentification row for each
        /// DeviceIdentification element under FDT/DeviceIdentifications; if there are no such
        /// elements, no rows are added. A missing ident:idDTMSupportLevel attribute only logs a
        /// warning, and the row is still added. Each row stores the untransformed reader XML in
        /// FDTXML and the transformed XML in FDTXmlType.
        /// </summary>
        void CreateDeviceIdentification(Fdt121DeviceIdentificationInfo identInfo, string transformedXml)
        {
            var doc = new XmlDocument();
            doc.LoadXml(transformedXml);
            var xmlNsmgr = new XmlNamespaceManager(doc.NameTable);
            // The prefixes are bound to these x-schema URIs, so elements in the transformed XML
            // match the XPath only if they use the same namespace URIs.
            xmlNsmgr.AddNamespace("ns", "x-schema:DTMDeviceTypeIdentSchema.xml");
            xmlNsmgr.AddNamespace("ident", "x-schema:DTMIdentSchema.xml");
            xmlNsmgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

            XmlNodeList deviceIdentNodeList = doc.SelectNodes("// ns:FDT/ns:DeviceIdentifications/ns:DeviceIdentification", xmlNsmgr);
            if (deviceIdentNodeList == null || deviceIdentNodeList.Count == 0) { return; }

            var insertedDeviceIdents = new List<DTMCatalogDataset.DeviceIdentificationRow>();

            foreach (XmlNode deviceIdentNodeIter in deviceIdentNodeList)
            {
                if (deviceIdentNodeIter == null)
                {
                    string warn = string.Format(CultureInfo.InvariantCulture, DtmCatalogResources.LogWarningElementOrAttributeNotFoundInDeviceIdentXml,
                                                new object[] { "// ns:FDT/ns:DeviceIdentifications/ns:DeviceIdentification" });
                    LogEvent(LogEventTypeEnum.warning, warn);
                }
                else
                {
                    XmlAttribute attr = null;
                    if (deviceIdentNodeIter.Attributes != null) { attr = deviceIdentNodeIter.Attributes["ident:idDTMSupportLevel"]; }
                    if (attr == null)
                    {
                        string warn = string.Format(CultureInfo.InvariantCulture, DtmCatalogResources.LogWarningElementOrAttributeNotFoundInDeviceIdentXml,
                                                    new object[] { "ident:idDTMSupportLevel" });
                        LogEvent(LogEventTypeEnum.warning, warn);
                    }
                }

                DTMCatalogDataset.DeviceIdentificationRow insertedDeviceIdent = _dtmCatalog.DeviceIdentification.NewDeviceIdentificationRow();
                insertedDeviceIdent.DeviceTypeRow = identInfo.DeviceTypeRow;
                insertedDeviceIdent.FDTXML = identInfo.DeviceIdentificationInformationXml;

                string fdtXmlString = transformedXml;
                // With several entries, each row gets its own copy of the document that keeps only
                // its own element. For example, "<R><L><D a='1'/><D a='2'/></L></R>" gives
                // "<R><L>\r\n<D a='2'/>\r\n</L></R>" for the second entry. The split uses the
                // first literal "<" plus the parent name plus ">" and the first "</" plus the
                // parent name, so the parent's opening tag must appear without attributes.
                if (deviceIdentNodeList.Count > 1)
                {
                    if (deviceIdentNodeIter != null && deviceIdentNodeIter.ParentNode != null)
                    {
                        string parentTag = deviceIdentNodeIter.ParentNode.Name;
                        string openingTagString = "<" + parentTag + ">";
                        string beginOfMultiples = transformedXml.Substring(0,
                                                                           fdtXmlString.IndexOf(openingTagString,
                                                                                                StringComparison.
                                                                                                    Ordinal) +
                                                                           openingTagString.Length);
                        string middleOfMultiples = "\r\n" + deviceIdentNodeIter.OuterXml + "\r\n";
                        string closingTagString = "</" + parentTag;
                        string endOfMultiples = transformedXml.Substring(transformedXml.IndexOf(closingTagString,
                                                                                                StringComparison.
                                                                                                    Ordinal));
                        fdtXmlString = beginOfMultiples + middleOfMultiples + endOfMultiples;
                    }
                }
                insertedDeviceIdent.FDTXmlType = fdtXmlString;
                // The Guid constructor throws FormatException for a non-GUID id. That ends this
                // entry in BuildDeviceIdentification's catch, after any rows already added for
                // earlier elements.
                insertedDeviceIdent.ProtocolID = new Guid(identInfo.ProtocolId);
                insertedDeviceIdent.SubDeviceType = identInfo.SubDeviceType;

                _dtmCatalog.DeviceIdentification.AddDeviceIdentificationRow(insertedDeviceIdent);
                insertedDeviceIdents.Add(insertedDeviceIdent);
            }
        }
    }
}
