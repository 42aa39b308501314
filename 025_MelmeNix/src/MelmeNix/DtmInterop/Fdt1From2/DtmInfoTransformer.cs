/*
 * Builds an FDT 1.2.0 style DTMInfo XML string from an FDT 2 DtmInfo and TypeInfo. The static
 * CreateDtmInfoXml makes a fresh instance, and its Create builds the tree from the top down. The
 * tree is a DTMInfo root holding a Descriptor, which has a Header, a DTM element filled from the
 * DtmInfo, and SchemaData. SchemaData holds a Device element with the type's product attributes
 * and one Protocol per bus category. Every element is created by the one XmlDocument that the
 * instance owns, so each instance serves a single call, and the result is that document's
 * OuterXml.
 */
using System;
using System.Xml;
using Fdt.Dtm;
using Fdt.Transformers;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>
    /// Takes the DtmInfo and TypeInfo from FDT 2.0.0 and translates them into a DtmInfo xml as defined in FDT 1.2.0
    /// </summary>
    internal class DtmInfoTransformer
    {
        #region Private fields

        private readonly DtmInfo sourceDtmInfo;
        private readonly Fdt.Dtm.TypeInfo sourceTypeInfo;
        private readonly XmlDocument document;

        #endregion

        #region Constructor

        private DtmInfoTransformer(DtmInfo dtmInfo, Fdt.Dtm.TypeInfo fdt2TypeInfo)
        {
            sourceDtmInfo = dtmInfo;
            sourceTypeInfo = fdt2TypeInfo;

            // XmlDocument only accepts nodes it created itself, so every Append method creates its
            // elements through this field.
            document = new XmlDocument();
            var xmlNsmgr = new XmlNamespaceManager(document.NameTable);
            xmlNsmgr.AddNamespace("Fdt", "http://www.fdt-jig.org/2005/FDT");
            xmlNsmgr.AddNamespace("xs", "http://www.w3.org/2001/XMLSchema");
        }
        #endregion

        #region Internal methods

        /// <summary>
        /// The only entry point; a new instance per call keeps separate documents from mixing.
        /// </summary>
        internal static string CreateDtmInfoXml(DtmInfo dtmInfo, Fdt.Dtm.TypeInfo fdt2TypeInfo)
        {
            var builder = new DtmInfoTransformer(dtmInfo, fdt2TypeInfo);
            return builder.Create();
        }

        #endregion

        #region Private Methods

        private string Create()
        {
            // The root is appended only after its whole subtree is filled, so the document never
            // holds a partial tree.
            var xmlRoot = document.CreateElement("DTMInfo", "http://www.fdt-jig.org/2005/FDT");
            AppendDtmInfo(xmlRoot);
            document.AppendChild(xmlRoot);

            return document.OuterXml;
        }

        private void AppendDtmInfo(XmlNode parent)
        {
            var descriptor = document.CreateElement("Descriptor", "http://www.fdt-jig.org/2005/FDT");
            AppendHeader(descriptor);
            AppendDevice(descriptor);
            AppendSchemaData(descriptor);
            parent.AppendChild(descriptor);
        }

        private void AppendHeader(XmlNode parent)
        {
            var header = document.CreateElement("Header", "http://www.fdt-jig.org/2005/FDT");
            // Both versions are fixed constants and are not read from either source object.
            header.SetAttribute("ProtocolVersion", "1.2.0");
            header.SetAttribute("DtmInfoVersion", "1.2.0");

            parent.AppendChild(header);
        }

        private void AppendDevice(XmlNode parent)
        {
            // With the "xs" prefix and the XML Schema namespace, this serializes as xs:DTM along
            // with a namespace declaration for that prefix.
            var device = document.CreateElement("xs", "DTM", "http://www.w3.org/2001/XMLSchema");
            device.SetAttribute("Name", sourceDtmInfo.Name);
            device.SetAttribute("Manufacturer", sourceDtmInfo.Vendor);
            device.SetAttribute("Version", sourceDtmInfo.Version.ToString());

            parent.AppendChild(device);
        }

        private void AppendSchemaData(XmlNode parent)
        {
            var data = document.CreateElement("SchemaData", "http://www.fdt-jig.org/2005/FDT");
            // Device, with its DTM and BusCategories children, is appended before SchemaData
            // itself goes into the Descriptor.
            AppendType(data);
            parent.AppendChild(data);
        }

        private void AppendType(XmlNode parent)
        {
            var device = document.CreateElement("xs", "Device", "http://www.w3.org/2001/XMLSchema");
            AppendAttributes(device);
            AppendBusCategories(device);

            parent.AppendChild(device);
        }

        private void AppendAttributes(XmlNode parent)
        {
            var attributes = document.CreateElement("xs", "DTM", "http://www.w3.org/2001/XMLSchema");
            attributes.SetAttribute("Name", sourceTypeInfo.ProductName);
            attributes.SetAttribute("Manufacturer", sourceTypeInfo.ProductManufacturerName);
            attributes.SetAttribute("Version", sourceTypeInfo.ProductRevision);
            // The product name, manufacturer, revision and date come from the TypeInfo, whereas
            // the Descriptor's DTM element uses the DtmInfo.
            attributes.SetAttribute("DeviceTypeFdtDate", sourceTypeInfo.Date);

            parent.AppendChild(attributes);
        }

        private void AppendBusCategories(XmlNode parent)
        {
            var busCategories = document.CreateElement("xs", "BusCategories", "http://www.w3.org/2001/XMLSchema");
            // If there are no bus categories, an empty BusCategories element is still appended.
            foreach (var busCategory in sourceTypeInfo.BusCategories)
            {
                var protocol = document.CreateElement("xs", "Protocol", "http://www.w3.org/2001/XMLSchema");
                // Format "D" gives the 36-character hyphenated GUID form, which is then
                // upper-cased in an invariant way.
                protocol.SetAttribute("RefId", busCategory.ProtocolId.ToString("D").ToUpperInvariant());

                busCategories.AppendChild(protocol);
            }

            parent.AppendChild(busCategories);
        }

        #endregion
    }
}
