namespace MelmeNix.Runtime.Fdt1Runtime.Transformers
{
    using System;
    using System.Collections.Generic;
    using System.Xml;
    using Fdt;
    using Fdt.Dtm.Network;
    using MelmeNix.Runtime.Fdt1Runtime.Fdt1Runtime;
    using MelmeNix.Runtime.Tools;

    /// <summary>
    /// Class for transforming bus category xml to bus categories.
    /// </summary>
    internal static class BusCategoryTransformer
    {
        /// <summary>
        /// Gets the bus protocol informations.
        /// </summary>
        /// <param name="xmlBusCategories">The XML bus categories.</param>
        /// <returns>Array of protocol infos.</returns>
        internal static Fdt1BusProtocolInfo[] GetBusProtocolInfos(string xmlBusCategories)
        {
            var xmlDoc = new XmlDocument();
            // The resolver is set to null so loading never fetches external entities or DTDs.
            xmlDoc.XmlResolver = null;
            var nsmgr = new XmlNamespaceManager(xmlDoc.NameTable);
            // The prefix must map to this exact namespace URI, or the XPath queries below find
            // nothing.
            nsmgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

            xmlDoc.LoadXml(xmlBusCategories);

            var busProtocolInfos = new List<Fdt1BusProtocolInfo>();
            // Only categories that have a busCategory attribute are taken; others are skipped
            // silently.
            var busCategoryNodes = xmlDoc.SelectNodes("//fdt:BusCategory[@busCategory]", nsmgr);
            
            if (busCategoryNodes != null && busCategoryNodes.Count > 0)
            {
                foreach (XmlNode busCategoryNode in busCategoryNodes)
                {
                    var communicationTypeNodes = busCategoryNode.SelectNodes("fdt:CommunicationTypeEntry/@communicationType", nsmgr);

                    if (communicationTypeNodes != null && communicationTypeNodes.Count > 0)
                    {
                        // An unrecognised communicationType value keeps the previous entry's type,
                        // starting with Required.
                        Fdt.BusCategory.CategoryType categoryType = Fdt.BusCategory.CategoryType.Required;

                        foreach (XmlNode communicationTypeNode in communicationTypeNodes)
                        {
                            switch (communicationTypeNode.Value.ToLower())
                            {
                                case "supported":
                                    categoryType = Fdt.BusCategory.CategoryType.Supported;
                                    break;

                                case "required":
                                    categoryType = Fdt.BusCategory.CategoryType.Required;
                                    break;
                            }

                            // One protocol info is added per communication type entry, so a
                            // category with two entries appears twice.
                            busProtocolInfos.Add(GetBusProtocolInfo(busCategoryNode, nsmgr, categoryType));
                        }
                    }
                    else
                    {
                        // A category without communication type entries counts as Required.
                        busProtocolInfos.Add(GetBusProtocolInfo(busCategoryNode, nsmgr, Fdt.BusCategory.CategoryType.Required));
                    }
                }
            }
            
            return busProtocolInfos.ToArray();
        }

        /// <summary>
        /// Gets the bus protocol information.
        /// </summary>
        /// <param name="xmlBusCategory">The XML bus category.</param>
        /// <param name="categoryType">Type of the category.</param>
        /// <returns>Bus protocol information.</returns>
        internal static Fdt1BusProtocolInfo GetBusProtocolInfo(string xmlBusCategory, BusCategory.CategoryType categoryType)
        {
            return InitializeInternal(xmlBusCategory, categoryType);
        }

        /// <summary>
        /// Gets the bus protocol information.
        /// </summary>
        /// <param name="xmlBusCategory">The XML bus category.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <param name="categoryType">Type of the category.</param>
        /// <returns>Bus protocol information.</returns>
        private static Fdt1BusProtocolInfo GetBusProtocolInfo(XmlNode xmlBusCategory, XmlNamespaceManager namespaceManager, BusCategory.CategoryType categoryType)
        {
            return InitializeInternal(xmlBusCategory, namespaceManager, categoryType);
        }

        /// <summary>
        /// Initializes the internal.
        /// </summary>
        /// <param name="xmlBusCategory">The XML bus category.</param>
        /// <param name="categoryType">Type of the category.</param>
        /// <returns>Initialized bus protocol information.</returns>
        /// <exception cref="System.ArgumentException">
        /// The provided XML has no valid bus category information.
        /// </exception>
        private static Fdt1BusProtocolInfo InitializeInternal(string xmlBusCategory, BusCategory.CategoryType categoryType)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            var nsmgr = new XmlNamespaceManager(xmlDoc.NameTable);
            nsmgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

            xmlDoc.LoadXml(xmlBusCategory);

            var categoryNode = xmlDoc.SelectSingleNode("//fdt:BusCategory[@busCategory]", nsmgr);

            if (categoryNode == null)
            {
                // Raised when no element of the given namespace carries a busCategory attribute.
                throw new ArgumentException("The provided XML has no valid bus category information.");
            }

            return InitializeInternal(categoryNode, nsmgr, categoryType);
        }

        /// <summary>
        /// Initializes the internal.
        /// </summary>
        /// <param name="categoryNode">The category node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <param name="communicationType">Type of the communication.</param>
        /// <returns>Initialized protocol information.</returns>
        /// <exception cref="System.ArgumentException">Lost attributes.</exception>
        private static Fdt1BusProtocolInfo InitializeInternal(XmlNode categoryNode, XmlNamespaceManager namespaceManager, BusCategory.CategoryType communicationType)
        {
            var xmlAttributes = categoryNode.Attributes;

            if (xmlAttributes == null)
            {
                throw new ArgumentException("Lost attributes.");
            }

            /* Get the protocol id. */
            var busCategoryAttribute = xmlAttributes["busCategory"];
            // The busCategory attribute is read without a null check; callers above only pass
            // nodes selected with that attribute.
            var protocolId = busCategoryAttribute.Value;

            /* Get or create a protocol name. */
            var protocolName = GetProtocolName(protocolId, xmlAttributes);
            var busCategory = CreateBusCategory(protocolId, protocolName, communicationType);

            /* Get the physical layer information. */
            var physicalLayerNodes = categoryNode.SelectNodes(".//fdt:PhysicalLayer", namespaceManager);
            var physicalLayer = GetPhysicalLayers(physicalLayerNodes);

            var busProtocolInfo = new Fdt1BusProtocolInfo(busCategory, physicalLayer);

            return busProtocolInfo;
        }

        /// <summary>
        /// Creates the bus category.
        /// </summary>
        /// <param name="protocolId">The protocol id.</param>
        /// <param name="protocolName">Name of the protocol.</param>
        /// <param name="categoryType">The communication type.</param>
        /// <returns>Bus category.</returns>
        private static BusCategory CreateBusCategory(string protocolId, string protocolName, BusCategory.CategoryType categoryType)
        {
            var id = new Guid(protocolId);

            var busCategory = new BusCategory(id, protocolName, categoryType);

            return busCategory;
        }

        /// <summary>
        /// Gets the physical layer.
        /// </summary>
        /// <param name="layers">The layers.</param>
        /// <returns>Collection of physical layer.</returns>
        private static IEnumerable<PhysicalLayer> GetPhysicalLayers(XmlNodeList layers)
        {
            var physicalLayers = new List<PhysicalLayer>();

            if (layers != null)
            {
                foreach (XmlNode layerNode in layers)
                {
                    var physicalLayer = GetPhysicalLayer(layerNode);
                    physicalLayers.Add(physicalLayer);
                }
            }

            if (physicalLayers.Count == 0)
            {
                // An empty result is replaced by one unknown layer, so callers always get at least
                // one entry.
                physicalLayers.Add(PhysicalLayer.CreateUnknownPhysicalLayer());
            }

            return physicalLayers;
        }

        /// <summary>
        /// Gets the physical layer.
        /// </summary>
        /// <param name="layerNode">The layer node.</param>
        /// <returns>Physical layer.</returns>
        private static PhysicalLayer GetPhysicalLayer(XmlNode layerNode)
        {
            var attributes = layerNode.Attributes;
            // physicalLayer is required; a missing attribute throws and a non-GUID value makes the
            // Guid constructor throw.
            var layerId = attributes["physicalLayer"].Value;
            var layerNameAttribute = attributes["physicalLayerName"];
            var name = layerNameAttribute != null ? layerNameAttribute.Value : string.Empty;

            var physicalLayerInfo = new PhysicalLayer(
                new Guid(layerId),
                name);

            return physicalLayerInfo;
        }

        /// <summary>
        /// Gets the name of the protocol.
        /// </summary>
        /// <param name="protocolId">The protocol id.</param>
        /// <param name="attributes">The attributes.</param>
        /// <returns>Name of the protocol.</returns>
        private static string GetProtocolName(string protocolId, XmlAttributeCollection attributes)
        {
            // Try to use the well known name first. Fallback to the name in the xml or to the empty string.
            var result = HumanReadableNameResolver.GetWellKnownNameForBusCategory(protocolId);

            // The resolver returns the id unchanged when it knows no name, so equality means "not
            // well known".
            if (result == protocolId)
            {
                var busCategoryNameAttribute = attributes["busCategoryName"];

                // Set default in case of no name in the XML
                if (busCategoryNameAttribute == null || string.IsNullOrEmpty(busCategoryNameAttribute.Value))
                {
                    // A missing or empty name attribute yields an empty string, never null.
                    result = string.Empty;
                }
                
                // Override default only if we have one in the XML
                if (busCategoryNameAttribute != null && !string.IsNullOrEmpty(busCategoryNameAttribute.Value))
                {
                    result = busCategoryNameAttribute.Value;
                }
            }

            return result;
        }
    }
}
