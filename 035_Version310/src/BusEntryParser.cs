/*
 * Turns bus-category XML into BusEntry objects. ParseEntries loads the whole text, selects every
 * matching node through a namespace manager with one registered prefix, and hands each node to
 * BuildEntry. The string overload of CreateEntry instead loads a fragment and uses only its first
 * match. BuildEntry reads the id attribute as a GUID, resolves a display name, builds the category
 * and collects the physical layers, which always hold at least one element.
 */
using System;
using System.Collections.Generic;
using System.Xml;

internal static class BusEntryParser
{
    public static BusEntry[] ParseEntries(string xml)
    {
        var document = new XmlDocument();
        var namespaceManager = new XmlNamespaceManager(document.NameTable);

        namespaceManager.AddNamespace(StringResources.GetString(732793632), StringResources.GetString(732793642));
        document.LoadXml(xml);

        var entries = new List<BusEntry>();

        // A node may contain type sub-nodes, and each type node yields its own entry, so a node
        // with two type nodes becomes two BusEntry objects that share the same id and layers.
        var nodes = document.SelectNodes(StringResources.GetString(732793840), namespaceManager);
        if (nodes != null && nodes.Count > 0)
        {
            foreach (XmlNode node in nodes)
            {
                var typeNodes = node.SelectNodes(StringResources.GetString(732793750), namespaceManager);

                if (typeNodes != null && typeNodes.Count > 0)
                {
                    Fdt.BusCategory.CategoryType categoryType = (Fdt.BusCategory.CategoryType)0;

                    foreach (XmlNode typeNode in typeNodes)
                    {
                        string value = typeNode.Value.ToLower();

                        // The lower-cased value is compared; a value matching neither string keeps
                        // the category type set by the previous type node of the same node, or 0
                        // for the first one.
                        if (value == StringResources.GetString(732793770))
                            categoryType = (Fdt.BusCategory.CategoryType)1;
                        else if (value == StringResources.GetString(732793434))
                            categoryType = (Fdt.BusCategory.CategoryType)0;

                        entries.Add(CreateEntry(node, namespaceManager, categoryType));
                    }
                }
                else
                {
                    // A node without type sub-nodes still produces exactly one entry, with
                    // category type 0.
                    entries.Add(CreateEntry(node, namespaceManager, (Fdt.BusCategory.CategoryType)0));
                }
            }
        }

        return entries.ToArray();
    }

    public static BusEntry CreateEntry(string xml, Fdt.BusCategory.CategoryType categoryType)
    {
        return BuildEntry(xml, categoryType);
    }

    private static BusEntry CreateEntry(XmlNode node, XmlNamespaceManager namespaceManager, Fdt.BusCategory.CategoryType categoryType)
    {
        return BuildEntry(node, namespaceManager, categoryType);
    }

    private static BusEntry BuildEntry(string xml, Fdt.BusCategory.CategoryType categoryType)
    {
        XmlDocument xmlDocument = new XmlDocument();
        var namespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
        namespaceManager.AddNamespace(StringResources.GetString(732793632), StringResources.GetString(732793642));

        xmlDocument.LoadXml(xml);

        // Only the first matching node is used and any further matches are ignored; no match at
        // all raises ArgumentException.
        var node = xmlDocument.SelectSingleNode(StringResources.GetString(732793840), namespaceManager);

        if (node == null)
            throw new ArgumentException(StringResources.GetString(732793417));

        return BuildEntry(node, namespaceManager, categoryType);
    }

    private static BusEntry BuildEntry(XmlNode node, XmlNamespaceManager namespaceManager, Fdt.BusCategory.CategoryType categoryType)
    {
        var attributes = node.Attributes;

        if (attributes == null)
            throw new ArgumentException(StringResources.GetString(732793351));

        // The id attribute must hold GUID text, because CreateBusCategory passes it to the Guid
        // constructor, which throws FormatException otherwise.
        string value = attributes[StringResources.GetString(732793406)].Value;
        string humanReadableName = ResolveHumanReadableName(value, attributes);
        var category = CreateBusCategory(value, humanReadableName, categoryType);

        var physicalLayers = ParsePhysicalLayers(node.SelectNodes(StringResources.GetString(732793552), namespaceManager));

        return new BusEntry(category, physicalLayers);
    }

    private static Fdt.BusCategory CreateBusCategory(string id, string name, Fdt.BusCategory.CategoryType categoryType)
    {
        return new Fdt.BusCategory(new Guid(id), name, categoryType);
    }

    private static IEnumerable<Fdt.Dtm.Network.PhysicalLayer> ParsePhysicalLayers(XmlNodeList nodes)
    {
        var layers = new List<Fdt.Dtm.Network.PhysicalLayer>();

        if (nodes != null)
        {
            foreach (XmlNode node in nodes)
            {
                var layer = ParsePhysicalLayer(node);

                layers.Add(layer);
            }
        }

        // With no layer nodes an unknown-layer placeholder is added, so the empty-to-null rule in
        // BusEntry never applies to entries built here.
        if (layers.Count == 0)
            layers.Add(Fdt.Dtm.Network.PhysicalLayer.CreateUnknownPhysicalLayer());

        return layers;
    }

    private static Fdt.Dtm.Network.PhysicalLayer ParsePhysicalLayer(XmlNode node)
    {
        var attributes = node.Attributes;

        // The GUID attribute is read unconditionally, while the name attribute is optional and
        // becomes an empty string when missing.
        string value = attributes[StringResources.GetString(732793546)].Value;
        var xmlAttribute = attributes[StringResources.GetString(732793598)];
        string name = xmlAttribute == null ? string.Empty : xmlAttribute.Value;

        return new Fdt.Dtm.Network.PhysicalLayer(new Guid(value), name);
    }

    private static string ResolveHumanReadableName(string id, XmlAttributeCollection attributes)
    {
        string name = MelmeNix.Runtime.Tools.HumanReadableNameResolver.GetWellKnownNameForBusCategory(id);

        // The resolver returning the id unchanged is taken to mean no well-known name exists; then
        // a non-empty name attribute is used, otherwise the empty string. A resolved well-known
        // name always wins over the attribute.
        if (name == id)
        {
            var xmlAttribute = attributes[StringResources.GetString(732793494)];

            if (xmlAttribute == null || string.IsNullOrEmpty(xmlAttribute.Value))
                name = string.Empty;

            if (xmlAttribute != null && !string.IsNullOrEmpty(xmlAttribute.Value))
                name = xmlAttribute.Value;
        }

        return name;
    }
}
