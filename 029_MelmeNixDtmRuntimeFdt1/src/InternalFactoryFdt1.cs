using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using System;
using System.Xml;

namespace MelmeNix.DtmRuntime.Fdt1
{
   
    /// <summary>
    /// Collection of the dyn factory methods for the OEM FDT Container to build whatever Runtime 
    /// structures are needed.
    /// </summary>
    internal static class InternalFactoryFdt1
    {
        #region FdtVersion factory methods
        /// <summary>
        /// Create FDT version by given Device Schema string.
        /// </summary>
        /// <param name="deviceDescriptionXml">Device Schema string.</param>
        /// <param name="dtmCategory">
        /// specify whether xml is a device xml ( which is the case if dtmCategory == DeviceTable)
        /// </param>
        /// <returns>Available FDT version.</returns>
        public static FDTVersion CreateFdtVersion(string deviceDescriptionXml, Fdt.Dtm.DtmCategory dtmCategory)        
        {
            return LoadFdtVersion(deviceDescriptionXml, dtmCategory);
        }

        /// <summary>
        /// Create FDT version by given device schema xml node.
        /// </summary>
        /// <param name="deviceDescriptionXmlNode">xml node taken from a device description xml.</param>
        /// <param name="namespaceManager">xml name space manager</param>
        /// <returns>Available FDT version.</returns>
        internal static FDTVersion CreateFdtVersion(XmlNode deviceDescriptionXmlNode, XmlNamespaceManager namespaceManager)
        {
            // This adds the prefix to the caller's manager, so the caller sees the change after
            // the call returns.
            namespaceManager.AddNamespace("FdtX", UriValidation.Fdt1Xdr);

            //search version node
            const string sXpathVersion = ".//FdtX:FdtVersion";

            return LoadFdtVersion(deviceDescriptionXmlNode.SelectSingleNode(sXpathVersion, namespaceManager));
        }
        #endregion

        #region public methods
        /// <summary>
        /// since the xml schema namespaces differ between device aand dtm level, and the xml given can just
        /// be the <DeviceCategories> or <InnerModuleCategories> node, we need to check wether its wellformed
        /// for further parasing.
        /// The Xml is transformed into:
        /// <Device> xmlns="www.fdt-jig.org/Fdt10/Generic.XDR"</Device>
        /// or
        /// <DTM> xmlns="www.fdt-jig.org/Fdt10/Fdt.XDR"</DTM>
        /// </summary>
        /// <param name="deviceDescriptionXml"> device description xml</param>
        /// <param name="dtmCategory">specify whether Device or Dtm node has to be created</param>
        /// <returns>
        /// Wellformed xml document
        /// </returns>
        internal static XmlDocument GetWellformedXml(string deviceDescriptionXml, Fdt.Dtm.DtmCategory dtmCategory)
        {
            var doc = new XmlDocument();

            // not a well-formed document, create new outer <Device> node
            if (!deviceDescriptionXml.StartsWith("<?xml"))
            {
                bool bDevice = dtmCategory == Fdt.Dtm.DtmCategory.DeviceTable;
                // For devices the Catalogue namespace is the literal "DeviceCategories", not a URI
                // constant.
                string nameSpace = bDevice ? "DeviceCategories" : UriValidation.Fdt1Xdr;

                // Input that does not start with "<?xml" is treated as a fragment and wrapped.
                // Input with a leading BOM or whitespace counts as a fragment and gets wrapped
                // again.
                string wellformedXml = "<?xml version=\"1.0\" encoding=\"utf-8\" ?>" +
                                       "<" + ((bDevice) ? "Device" : "DTM") + " xmlns=\"" + UriValidation.Fdt10 + "\">" +
                                        "<Catalogue xmlns=\"" + nameSpace + "\">";

                string firstNode = "CatalogueDevices";

                // Devices put the fragment inside DtmInformation after a schema-version element;
                // DTMs put it inside CatalogueDevices.
                if (bDevice)
                {
                    wellformedXml = wellformedXml + "<CatalogueSchemaVersion>" + UriValidation.Fdt1Xdr + "</CatalogueSchemaVersion>";
                    firstNode = "DtmInformation";
                }

                deviceDescriptionXml = wellformedXml + @"<" + firstNode + @">" + deviceDescriptionXml +
                           "</" + firstNode + "></Catalogue></" + ((bDevice) ? "Device" : "DTM") + ">";
            }

            doc.LoadXml(deviceDescriptionXml);

            return doc;
        }
        #endregion

        #region private methods
        /// <summary>
        /// Create FDT version by given device schema string.
        /// </summary>
        /// <param name="deviceDescriptionXml">Device Schema string.</param>
        /// <param name="dtmCategory">
        /// specify whether xml is a device xml ( which is the case if dtmCategory == DeviceTable)
        /// </param>
        private static FDTVersion LoadFdtVersion(string deviceDescriptionXml, Fdt.Dtm.DtmCategory dtmCategory)
        {
            //get a fingerprint
            XmlDocument doc = GetWellformedXml(deviceDescriptionXml, dtmCategory);
            
            var namespaceManager = new XmlNamespaceManager(doc.NameTable);
            // Only the FdtX prefix is used in the query below; the other two prefixes are
            // registered but not read here.
            namespaceManager.AddNamespace("fdt", UriValidation.Fdt1Device);
            namespaceManager.AddNamespace("CATA", UriValidation.Fdt10Catalogue);
            namespaceManager.AddNamespace("FdtX", UriValidation.Fdt1Xdr);

            const string sXpathVersion = ".//FdtX:FdtVersion";
            return LoadFdtVersion(doc.SelectSingleNode(sXpathVersion, namespaceManager));
        }

        /// <summary>
        /// Create FDT version by given node.
        /// </summary>
        /// <param name="versionNode">xml node for fdt version node.</param>
        /// <returns>FDT version instance</returns>
        private static FDTVersion LoadFdtVersion(XmlNode versionNode)
        {
            int major = 1;
            int minor = 2;
            int micro = 0;
            int bugfixLevel = 0;

            if (versionNode == null) return new FDTVersion(major, minor, micro, bugfixLevel);

            var versionAttributesNode = versionNode.Attributes;
            if (versionAttributesNode == null) return new FDTVersion(major, minor, micro, bugfixLevel);

            //xdr, FdtMajorVersion
            XmlAttribute majorAttrib = versionAttributesNode["FdtMajorVersion"];

            if (majorAttrib != null)
            {
                // On a parse failure TryParse sets the value to 0, so a malformed attribute gives
                // 0 rather than the default. For example, FdtMinorVersion="x" yields 1.0.0.0.
                int.TryParse(majorAttrib.Value, out major);
            }

            //xdr, FdtMinorVersion
            XmlAttribute minorAttrib = versionAttributesNode["FdtMinorVersion"];
            if (minorAttrib != null)
            {
                int.TryParse(minorAttrib.Value, out minor);
            }    
            
            //xdr, FdtMicroVersion
            XmlAttribute microAttrib = versionAttributesNode["FdtMicroVersion"];
            if (microAttrib != null)
            {
                int.TryParse(microAttrib.Value, out micro);
            }

            //xdr, FdtBugfixLevel
            XmlAttribute bugfixLevelAttrib = versionAttributesNode["FdtBugfixLevel"];
            if ((bugfixLevelAttrib != null) && (bugfixLevelAttrib.Value != null))
            {
                int.TryParse(bugfixLevelAttrib.Value, out bugfixLevel);
            }

            return new FDTVersion(major, minor, micro, bugfixLevel);
        }
        #endregion
    }
}
