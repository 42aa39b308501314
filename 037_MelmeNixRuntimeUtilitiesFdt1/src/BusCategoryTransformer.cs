/*
 * Turns FDT 1.x bus category XML into Fdt1BusProtocolInfo objects, each pairing an Fdt.BusCategory
 * with its physical layers. Both public entry points parse the string into an XmlDocument with a
 * namespace manager that binds the prefix e. They then hand each selected ProtDescriptionRef node
 * to the node-based BuildAbstractProtocolInfo. That method reads the id attribute as a GUID and
 * resolves a display name through HumanReadableNameResolver, with the name attribute as fallback.
 * It also collects the PhysicalLayer children and defaults to one unknown layer when there are
 * none.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using MelmeNix.Runtime.Tools;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.Runtime.Utilities.Fdt1
{
    /// <summary>
    /// provides transformation methods for bus categories.
    /// </summary>
    public static class BusCategoryTransformer
    {
        /// <summary>
        /// XPath matches by namespace URI, not by prefix, so this prefix need not match the one the
        /// container's XML uses. Every query in this class is written with it and needs a namespace
        /// manager that binds it.
        /// </summary>
        internal const string XmlNsPrefix = "e";
        internal const string XmlNsUri = "http://www.hartcomm.org/Schemas/FDT/Protocol/Description";

        internal const string XmlAttributeId = "id";
        internal const string XmlAttributeName = "name";
        internal const string XmlAttributeCreationDateTime = "cdt";

        // lower case: compared with the lowered xsi:type value
        private const string XSI_TYPE_REGULAR_BUS_CATEGORY = "fdtregularbuscategory";
        private const string XSI_TYPE_UNDEFINED_BUS_CATEGORY = "fdtundefinedbuscategory";

        /// <summary>
        /// gets all supported protocols from an FDT 1.x container.
        /// </summary>
        /// <param name="xmlBusCategories">the xml string of available bus protocols.</param>
        /// <returns>the protocol infos for all supported protocols.</returns>
        public static Fdt1BusProtocolInfo[] GetBusProtocolInfos(string xmlBusCategories)
        {
            XmlDocument document = new XmlDocument();
            // The namespace manager shares the document's name table; xsi is registered only
            // because the attribute query below addresses xsi:type.
            XmlNamespaceManager nsmgr = new XmlNamespaceManager(document.NameTable);
            nsmgr.AddNamespace(XmlNsPrefix, XmlNsUri);
            nsmgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");
            // Malformed XML makes LoadXml throw XmlException, and nothing is returned.
            document.LoadXml(xmlBusCategories);

            List<Fdt1BusProtocolInfo> protocolInfos = new List<Fdt1BusProtocolInfo>();

            // Absolute path: only ProtDescriptionRef elements directly under a root BusCategories
            // element count, and no match yields an empty array.
            XmlNodeList supportedProtocolList = document.SelectNodes("/e:BusCategories/e:ProtDescriptionRef", nsmgr);
            if ((supportedProtocolList != null) && (supportedProtocolList.Count > 0))
            {
                foreach (XmlNode xmlNode in supportedProtocolList)
                {
                    // Selects the xsi:type attributes of the ref's BusCategory children rather
                    // than the elements, so a BusCategory without xsi:type is not counted.
                    XmlNodeList xmlCategoryBusNodeList = xmlNode.SelectNodes("e:BusCategory/@xsi:type", nsmgr);
                    if ((xmlCategoryBusNodeList != null) && (xmlCategoryBusNodeList.Count > 0))
                    {
                        Fdt.BusCategory.CategoryType categoryType = Fdt.BusCategory.CategoryType.Undefined;
                        foreach (XmlNode busCategoryNode in xmlCategoryBusNodeList)
                        {
                            // Lowering makes the match case-insensitive against the lower-case
                            // constants, e.g. FdtRegularBusCategory becomes fdtregularbuscategory
                            // and maps to Regular.
                            string busCategoryNodeValue = busCategoryNode.Value.ToLower();
                            switch (busCategoryNodeValue)
                            {
                                case XSI_TYPE_REGULAR_BUS_CATEGORY:
                                    categoryType = Fdt.BusCategory.CategoryType.Regular;
                                    break;
                                case XSI_TYPE_UNDEFINED_BUS_CATEGORY:
                                    categoryType = Fdt.BusCategory.CategoryType.Undefined;
                                    break;
                            }

                            // One info is added per xsi:type attribute, so a ref with two typed
                            // BusCategory children yields two infos with the same id, name and
                            // physical layers.
                            protocolInfos.Add(BuildBusProtocolInfo(xmlNode, nsmgr, categoryType));
                        }
                    }
                    else
                    {
                        // A ref without any typed BusCategory still yields exactly one info, typed
                        // Undefined.
                        protocolInfos.Add(BuildBusProtocolInfo(xmlNode, nsmgr, Fdt.BusCategory.CategoryType.Undefined));
                    }
                }
            }

            return protocolInfos.ToArray();
        }

        /// <summary>
        /// gets a single protocol info from an FDT 1.x container.
        /// </summary>
        /// <param name="xmlBusCategory">the xml string of bus category.</param>
        /// <param name="categoryType">the bus category type.</param>
        /// <returns>the protocol info.</returns>
        public static Fdt1BusProtocolInfo GetBusProtocolInfo(string xmlBusCategory, Fdt.BusCategory.CategoryType categoryType)
        {
            // Unlike GetBusProtocolInfos, the caller supplies the category type here, and no
            // xsi:type is read.
            return BuildAbstractProtocolInfo(xmlBusCategory, categoryType);
        }

        private static Fdt1BusProtocolInfo BuildBusProtocolInfo(XmlNode protocolNode, XmlNamespaceManager nsmgr, Fdt.BusCategory.CategoryType categoryType)
        {
            return BuildAbstractProtocolInfo(protocolNode, nsmgr, categoryType);
        }

        private static Fdt1BusProtocolInfo BuildAbstractProtocolInfo(string xmlBusCategory, Fdt.BusCategory.CategoryType categoryType)
        {
            XmlDocument document = new XmlDocument();
            XmlNamespaceManager nsmgr = new XmlNamespaceManager(document.NameTable);
            nsmgr.AddNamespace(XmlNsPrefix, XmlNsUri);
            document.LoadXml(xmlBusCategory);
            // SelectSingleNode takes the first ProtDescriptionRef in document order; any further
            // refs in the string are ignored.
            XmlNode busCategoryNode = document.SelectSingleNode("/e:BusCategories/e:ProtDescriptionRef", nsmgr);
            if (busCategoryNode == null)
            {
                throw new ArgumentException("the bus category is not formed correctly!");
            }

            return BuildAbstractProtocolInfo(busCategoryNode, nsmgr, categoryType);
        }

        private static Fdt1BusProtocolInfo BuildAbstractProtocolInfo(XmlNode categoryNode, XmlNamespaceManager nsmgr, Fdt.BusCategory.CategoryType categoryType)
        {
            // Attributes is null for nodes that are not elements.
            XmlAttributeCollection attributeCollection = categoryNode.Attributes;
            if (attributeCollection == null)
            {
                throw new ArgumentException("the attributes of the bus category could not be fetched!");
            }

            // A missing id attribute makes the indexer return null, and this line then throws
            // NullReferenceException.
            string categoryId = attributeCollection[XmlAttributeId].Value;
            string categoryName = GetCategoryName(categoryId, attributeCollection);

            // The Guid constructor throws FormatException when the id is not a GUID string, so
            // every category id must be a GUID.
            Fdt.BusCategory busCategory = BuildBusCategory(categoryId, categoryName, categoryType);
            // Relative path from the ref node: only its direct PhysicalLayer children are used.
            IEnumerable<Fdt.Dtm.Network.PhysicalLayer> supportedPhysicalLayers = BuildPhysicalLayers(categoryNode.SelectNodes("e:PhysicalLayer", nsmgr));
            return new Fdt1BusProtocolInfo(busCategory, supportedPhysicalLayers);
        }

        private static Fdt.BusCategory BuildBusCategory(string categoryId, string busCategoryName, Fdt.BusCategory.CategoryType categoryType)
        {
            return new Fdt.BusCategory(new Guid(categoryId), busCategoryName, categoryType);
        }

        private static IEnumerable<Fdt.Dtm.Network.PhysicalLayer> BuildPhysicalLayers(XmlNodeList xmlNodeList)
        {
            List<Fdt.Dtm.Network.PhysicalLayer> result = new List<Fdt.Dtm.Network.PhysicalLayer>();
            if (xmlNodeList != null)
            {
                foreach (XmlNode xmlNode in xmlNodeList)
                {
                    result.Add(BuildAbstractPhysicalLayer(xmlNode));
                }
            }

            // Keeps the list non-empty: a ref with no PhysicalLayer children gets a single unknown
            // layer.
            if (result.Count == 0)
            {
                result.Add(Fdt.Dtm.Network.PhysicalLayer.CreateUnknownPhysicalLayer());
            }

            return result;
        }

        private static Fdt.Dtm.Network.PhysicalLayer BuildAbstractPhysicalLayer(XmlNode xmlNode)
        {
            XmlAttributeCollection attributeCollection = xmlNode.Attributes;
            // Each PhysicalLayer needs a GUID id attribute, while a missing name attribute becomes
            // an empty string.
            string plId = attributeCollection[XmlAttributeId].Value;
            XmlAttribute nameAttribute = attributeCollection[XmlAttributeName];
            string plName = (nameAttribute != null) ? nameAttribute.Value : string.Empty;
            return new Fdt.Dtm.Network.PhysicalLayer(new Guid(plId), plName);
        }

        private static string GetCategoryName(string categoryId, XmlAttributeCollection attributeCollection)
        {
            // The resolver's result equals the id when it knows no name for it, and that equality
            // is the signal to fall back to the container.
            string categoryName = HumanReadableNameResolver.GetWellKnownNameForBusCategory(categoryId);
            if (categoryName == categoryId)
            {
                // there's no name for the given bus category well known to us -> take it from the container
                XmlAttribute containerDefinedCategoryNameAttribute = attributeCollection[XmlAttributeName];

                // The two checks are complementary: a missing or empty name attribute gives an
                // empty name, and otherwise the attribute's text is used. For example, an unknown
                // id with name="X" gives "X", and with no name attribute it gives "".
                if ((containerDefinedCategoryNameAttribute == null) || string.IsNullOrEmpty(containerDefinedCategoryNameAttribute.Value))
                {
                    categoryName = string.Empty;
                }

                if ((containerDefinedCategoryNameAttribute != null) && !string.IsNullOrEmpty(containerDefinedCategoryNameAttribute.Value))
                {
                    categoryName = containerDefinedCategoryNameAttribute.Value;
                }
            }

            return categoryName;
        }
    }
}
