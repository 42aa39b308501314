namespace MelmeNix.Runtime
{
    using System.Xml;
    using System.Drawing;
    using MelmeNix.Runtime.ComponentImplementation.Utilities;

    /// <summary>
    /// Helper class that provides access to all icon information (at least the ones available in the
    /// validated FDT Device DTM XML)
    /// </summary>
    internal class IconCollection
    {
        private string _device;
        private string _diagnosis;
        /// <summary>
        /// Every icon path starts empty, so the indexer never returns null for a state that has no
        /// icon.
        /// </summary>
        private string _oem = string.Empty;

        /// <summary>
        /// Creates a new <see cref="IconCollection"/> out of the given FDT Device DTM XML.
        /// </summary>
        /// <param name="type">The type of the DTM.</param>
        /// <param name="xml">The FDT XML Device DTM document.</param>
        public IconCollection(Fdt.Dtm.DtmCategory type, string xml)
        {
            _device = string.Empty;
            _diagnosis = string.Empty;
            _oem = string.Empty;

            InitializeInternal(type, xml);
        }

        /// <summary>
        /// Obtains the filename of a specific icon.
        /// </summary>
        /// <param name="state">The state of the icon.</param>
        /// <returns>The filename of the icon corresponding to the specified <see cref="DTMDeviceState"/>.</returns>
        public string this[DTMDeviceState state]
        {
            get
            {
                switch (state)
                {
                    case DTMDeviceState.Device:
                        return _device;
                    case DTMDeviceState.Diagnosis:
                        return _diagnosis;
                    case DTMDeviceState.OEM:
                        return _oem;
                    default:
                        // Unknown states yield an empty path rather than an error.
                        return string.Empty;
                }
            }
        }

        /// <summary>
        /// The path may be empty when no icon of that state exists.
        /// </summary>
        public System.Drawing.Icon GetIcon(DTMDeviceState state)
        {
            var iconFilePath = this[state];
            var icon = Utility.CreateIcon(iconFilePath);

            return icon;
        }

        private void InitializeInternal(Fdt.Dtm.DtmCategory type, string xml)
        {
            // initialize the collection
            // namespaces
            bool isBtm = (type == Fdt.Dtm.DtmCategory.ProtocolDTM);
            XmlDocument doc = new XmlDocument();
            // No resolver, so the x-schema namespace names are never fetched; they only match
            // elements.
            doc.XmlResolver = null;
            XmlNamespaceManager mgr = new XmlNamespaceManager(doc.NameTable);
            string ns = isBtm ? "x-schema:BtmDataTypesSchema.xml" : "x-schema:FDTDataTypesSchema.xml";
            mgr.AddNamespace("ns", ns);

            // load xml
            doc.LoadXml(xml);

            // Xpath
            string xpath = isBtm ? "//ns:BlockIcon" : "//ns:DeviceIcon";
            XmlNodeList nodes = doc.SelectNodes(xpath, mgr);
            // A document without icon elements leaves all paths empty.
            if (null == nodes || nodes.Count == 0)
            {
                // no icon nodes found
                return;
            }

            // iterate through all icons
            foreach (XmlNode node in nodes)
            {
                XmlAttributeCollection atts = node.Attributes;
                XmlAttribute graphicState = atts["deviceGraphicState"];

                // For protocol DTMs the path attribute is namespaced with the FDT data types
                // schema; a missing path attribute throws.
                string nsp = isBtm ? "x-schema:FDTDataTypesSchema.xml" : null;
                string path = isBtm ? atts["path", nsp].Value : atts["path"].Value;
                path = PathService.GetLocalPathFromUri(path);

                // An icon without a state counts as the device icon.
                if (graphicState == null)
                {
                    _device = path;
                    continue;
                }

                // check for the state of the icon, be careful: attributes are case sensitive
                switch (graphicState.Value)
                {
                    case "device":
                        _device = path;
                        break;
                    case "diagnosis":
                        _diagnosis = path;
                        break;
                    case "oem":
                        _oem = path;
                        break;
                }
            }
        }
    }
}
