/*
 * Reads description XML for several purposes. CreateDocument loads the text as is when it begins
 * with a known prefix, and otherwise wraps it in a generated header and a root element before
 * loading. The two bus-category methods delegate to BusEntryParser and filter the result by
 * communication type. The data-set-format methods look up one or all format nodes and map their
 * attributes into DataSetFormat objects.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;

internal static class DescriptionXmlReader
{
    public static XmlDocument CreateDocument(string xml, Fdt.Dtm.DtmCategory category)
    {
        XmlDocument document = new XmlDocument();

        // Text that already starts with the prefix is loaded untouched; anything else is treated
        // as a fragment that needs a wrapper.
        if (!xml.StartsWith(StringResources.GetString(732793891)))
        {
            // Category value 5 picks a different schema name, an extra header part and a different
            // wrapping element name; every other category uses the default pair.
            bool isSpecialCategory = category == (Fdt.Dtm.DtmCategory)5;
            string schemaName = isSpecialCategory ? StringResources.GetString(732794080) : StringResources.GetString(732794072);
            string header = StringResources.GetString(732793992) + StringResources.GetString(732794020) + schemaName + StringResources.GetString(732794711) + StringResources.GetString(732793642) + StringResources.GetString(732794699) + StringResources.GetString(732794724);
            string elementName;

            if (isSpecialCategory)
            {
                header += StringResources.GetString(732794638) + StringResources.GetString(732794072) + StringResources.GetString(732794662) + StringResources.GetString(732794270);
                elementName = StringResources.GetString(732794842);
            }
            else
            {
                elementName = StringResources.GetString(732794824);
            }

            // The result is the header, the opening tag of elementName, the original fragment,
            // then the closing tag; LoadXml throws XmlException if the combined text is not
            // well-formed.
            xml = header + StringResources.GetString(732794870) + elementName + StringResources.GetString(732794848) + xml + StringResources.GetString(732794856) + elementName + StringResources.GetString(732794769);
        }

        document.LoadXml(xml);

        return document;
    }

    public static Fdt.BusCategory[] ParseSelectedBusCategories(string xml)
    {
        return FilterBusCategories(xml, true);
    }

    public static Fdt.BusCategory[] ParseOtherBusCategories(string xml)
    {
        return FilterBusCategories(xml, false);
    }

    public static MelmeNix.Runtime.DataSetFormat ParseDataSetFormat(string xml)
    {
        XmlDocument doc = new XmlDocument();
        var namespaceManager = new XmlNamespaceManager(doc.NameTable);

        namespaceManager.AddNamespace(StringResources.GetString(732794276), StringResources.GetString(732794783));
        namespaceManager.AddNamespace(StringResources.GetString(732793632), StringResources.GetString(732793642));

        // Malformed input is reported as null rather than as an exception, and so is a document
        // with no matching node.
        try
        {
            doc.LoadXml(xml);
        }
        catch
        {
            return null;
        }

        var item = doc.SelectSingleNode(StringResources.GetString(732794784), namespaceManager);

        if (item == null)
            return null;

        var attributes = item.Attributes;
        // The version attribute is required, while a missing application identifier becomes an
        // empty string.
        string version = attributes[StringResources.GetString(732794439)].Value;
        var attribute = attributes[StringResources.GetString(732794487)];
        string applicationIdentifier = attribute == null ? string.Empty : attribute.Value;

        return new MelmeNix.Runtime.DataSetFormat(version, applicationIdentifier);
    }

    public static MelmeNix.Runtime.DataSetFormat[] ParseDataSetFormats(string xml)
    {
        var document = new XmlDocument();
        var namespaceManager = new XmlNamespaceManager(document.NameTable);
        namespaceManager.AddNamespace(StringResources.GetString(732794276), StringResources.GetString(732794783));
        namespaceManager.AddNamespace(StringResources.GetString(732793632), StringResources.GetString(732793642));

        // Here a load failure yields an empty array, the same result as finding no matching nodes.
        try
        {
            document.LoadXml(xml);
        }
        catch
        {
            return new MelmeNix.Runtime.DataSetFormat[0];
        }

        var nodes = document.SelectNodes(StringResources.GetString(732794473), namespaceManager);

        if (nodes == null || nodes.Count == 0)
            return new MelmeNix.Runtime.DataSetFormat[0];

        var list = new List<MelmeNix.Runtime.DataSetFormat>();

        foreach (XmlNode item in nodes)
        {
            var attributes = item.Attributes;
            string version = attributes[StringResources.GetString(732794439)].Value;
            var attribute = attributes[StringResources.GetString(732794487)];
            string applicationIdentifier = attribute == null ? string.Empty : attribute.Value;
            // Support level defaults to Mandatory. When the attribute exists, its text is parsed
            // case-insensitively by name, and an unknown name throws ArgumentException from
            // Enum.Parse, since only loading is inside the try.
            var supportLevel = MelmeNix.Runtime.DataSetFormat.SupportLevelEnum.Mandatory;
            var supportLevelAttribute = attributes[StringResources.GetString(732794418)];

            if (supportLevelAttribute != null)
                supportLevel = (MelmeNix.Runtime.DataSetFormat.SupportLevelEnum)Enum.Parse(typeof(MelmeNix.Runtime.DataSetFormat.SupportLevelEnum), supportLevelAttribute.Value, ignoreCase: true);

            var format = new MelmeNix.Runtime.DataSetFormat(version, applicationIdentifier, supportLevel);

            list.Add(format);
        }

        return list.ToArray();
    }

    private static Fdt.BusCategory[] FilterBusCategories(string xml, bool selected)
    {
        // Selected maps to category type 1 and other to 0. Because ParseEntries can return several
        // entries for one node, the result may contain categories with the same id.
        var categoryType = selected ? (Fdt.BusCategory.CategoryType)1 : (Fdt.BusCategory.CategoryType)0;

        return BusEntryParser.ParseEntries(xml)
                 .Select(entry => entry.GetCategory())
                 .Where(category => category.CommunicationType == categoryType)
                 .ToArray();
    }
}
