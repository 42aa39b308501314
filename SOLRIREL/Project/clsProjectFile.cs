/*
 * Saves and loads the project as XML, with three sections in a fixed order: project nodes, plant
 * nodes and database objects. Save writes each tree recursively, so every child element sits
 * inside its parent's element. Load parses the file and checks its root, and Read rebuilds the
 * three sections in the same order. That order matters because each plant node looks up its linked
 * project node by id. File-system errors and XML parse errors are turned into
 * QuaneVelExceptionUserMessage with the file name.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Xml;

using JALREFEN.Exceptions;
using SOLRIREL.Database;
using SOLRIREL.Plant;

namespace SOLRIREL.Project
{
    /// <summary>
    /// The project file (.PW6, a template .TP6): plain XML with the project tree (each node with
    /// its persistent data per descriptor), the plant view and the persistent objects of the
    /// database. Nodes keep their ids, children follow their parent in order.
    /// </summary>
    internal static class clsProjectFile
    {
        /// <summary>
        /// Load rejects any document whose root element has another name.
        /// </summary>
        internal const string CROOT = "QuaneVelProject";
        /// <summary>
        /// Written as the FormatVersion attribute of the root; Read does not look at it.
        /// </summary>
        internal const string CFORMATVERSION = "6.0";
        /// <summary>
        /// These element names must stay the same in the write and read methods, because Read finds
        /// elements only by exact name.
        /// </summary>
        private const string CPROJECTNODES = "ProjectNodes";
        private const string CPROJECTNODE = "ProjectNode";
        private const string CPERSISTENTDATA = "PersistentData";
        private const string CPLANTNODES = "PlantNodes";
        private const string CPLANTNODE = "PlantNode";
        private const string CICON = "Icon";
        private const string CPERSISTENTOBJECTS = "PersistentObjects";
        private const string CPERSISTENTOBJECT = "PersistentObject";
        private const string CITEM = "Item";
        private const string CVALUE = "Value";

        #region Save

        internal static void Save(string filename, clsQuaneVelKernel kernel)
        {
            try
            {
                // Entitize writes newlines inside values as character entities, so they survive
                // parsing; Load's PreserveWhitespace keeps them. Indent adds whitespace text nodes
                // between elements, which Elements skips.
                XmlWriterSettings settings = new XmlWriterSettings { Indent = true, NewLineHandling = NewLineHandling.Entitize };
                using (XmlWriter writer = XmlWriter.Create(filename, settings))
                {
                    writer.WriteStartDocument();
                    writer.WriteStartElement(CROOT);
                    writer.WriteAttributeString("FormatVersion", CFORMATVERSION);

                    writer.WriteStartElement(CPROJECTNODES);
                    // Only root nodes are iterated here; WriteProjectNode nests every descendant
                    // inside them.
                    foreach (clsProjectNode node in kernel.ProjectInt.RootNodes) WriteProjectNode(writer, node);
                    writer.WriteEndElement();

                    writer.WriteStartElement(CPLANTNODES);
                    foreach (clsPlantNode node in kernel.PlantInt.RootNodes) WritePlantNode(writer, node);
                    writer.WriteEndElement();

                    writer.WriteStartElement(CPERSISTENTOBJECTS);
                    // Each database object becomes one element keyed by its descriptor, with its
                    // item tree as nested content.
                    foreach (KeyValuePair<string, clsPersistentDataItem> obj in kernel.DatabaseInt.Objects)
                    {
                        writer.WriteStartElement(CPERSISTENTOBJECT);
                        writer.WriteAttributeString("Descriptor", obj.Key);
                        WriteItemContent(writer, obj.Value);
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();

                    writer.WriteEndElement();
                    writer.WriteEndDocument();
                }
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is ArgumentException || ex is NotSupportedException)
            {
                throw new QuaneVelExceptionUserMessage("Das Projekt konnte nicht in \"" + filename + "\" gespeichert werden: " + ex.Message, ex);
            }
        }

        private static void WriteProjectNode(XmlWriter writer, clsProjectNode node)
        {
            writer.WriteStartElement(CPROJECTNODE);
            writer.WriteAttributeString("Id", node.Id);
            writer.WriteAttributeString("CatalogueId", node.CatalogueId);
            writer.WriteAttributeString("DeviceObject", node.DeviceObjectId);
            writer.WriteAttributeString("DeviceName", node.DeviceName);
            writer.WriteAttributeString("Tagname", node.Tagname);
            writer.WriteAttributeString("Comment", node.Comment);
            writer.WriteAttributeString("Address", node.Address);
            writer.WriteAttributeString("SortKey", node.SortKey);
            // XmlConvert writes "true" or "false"; ReadProjectNode treats any value other than
            // "false" as visible.
            writer.WriteAttributeString("Visible", XmlConvert.ToString(node.Visible));
            // RoundtripKind keeps the DateTimeKind, for example a trailing Z for UTC, so ReadDate
            // restores the same kind.
            writer.WriteAttributeString("CreationDate", XmlConvert.ToString(node.CreationDate, XmlDateTimeSerializationMode.RoundtripKind));
            writer.WriteAttributeString("ChangeDate", XmlConvert.ToString(node.ChangeDate, XmlDateTimeSerializationMode.RoundtripKind));
            // Each persistent data entry is written as element text under its descriptor, so the
            // value needs no escaping of its own.
            foreach (KeyValuePair<string, string> data in node.PersistentDataInt)
            {
                writer.WriteStartElement(CPERSISTENTDATA);
                writer.WriteAttributeString("Descriptor", data.Key);
                writer.WriteString(data.Value);
                writer.WriteEndElement();
            }
            // Children follow the persistent data inside this element, in ChildList order, which
            // Read restores when it inserts them.
            foreach (clsProjectNode child in node.ChildList) WriteProjectNode(writer, child);
            writer.WriteEndElement();
        }

        private static void WritePlantNode(XmlWriter writer, clsPlantNode node)
        {
            writer.WriteStartElement(CPLANTNODE);
            writer.WriteAttributeString("Id", node.Id);
            writer.WriteAttributeString("Caption", node.Caption);
            // A plant node without a linked project node gets an empty ProjectNode attribute.
            writer.WriteAttributeString("ProjectNode", node.ProjectNode == null ? "" : node.ProjectNode.Id);
            writer.WriteAttributeString("CreationDate", XmlConvert.ToString(node.CreationDate, XmlDateTimeSerializationMode.RoundtripKind));
            writer.WriteAttributeString("ChangeDate", XmlConvert.ToString(node.ChangeDate, XmlDateTimeSerializationMode.RoundtripKind));
            if (node.Icon != null)
            {
                using (MemoryStream stream = new MemoryStream())
                {
                    // The icon is saved into memory and stored as Base64 text, because XML content
                    // cannot hold raw bytes.
                    node.Icon.Save(stream);
                    writer.WriteElementString(CICON, Convert.ToBase64String(stream.ToArray()));
                }
            }
            foreach (clsPlantNode child in node.ChildList) WritePlantNode(writer, child);
            writer.WriteEndElement();
        }

        /// <summary>
        /// A null value is left out; any other value is written as its text.
        /// </summary>
        private static void WriteItemContent(XmlWriter writer, clsPersistentDataItem item)
        {
            // InvariantCulture keeps the text independent of the machine's culture, so 1.5 is
            // written as "1.5", never "1,5". On reading, the value comes back as this text, not as
            // its original type.
            if (item.Value != null) writer.WriteElementString(CVALUE, Convert.ToString(item.Value, System.Globalization.CultureInfo.InvariantCulture));
            // Child items are written recursively under their Name, so any depth of nesting
            // round-trips.
            foreach (clsPersistentDataItem child in item.ItemList)
            {
                writer.WriteStartElement(CITEM);
                writer.WriteAttributeString("Name", child.Name);
                WriteItemContent(writer, child);
                writer.WriteEndElement();
            }
        }

        #endregion

        #region Load

        /// <summary>
        /// Reads the file; a file that is missing or no project file gives the user's message.
        /// </summary>
        internal static XmlDocument Load(string filename)
        {
            // Checked before parsing so a missing file gets its own message instead of a generic
            // I/O error.
            if (!File.Exists(filename)) throw new QuaneVelExceptionUserMessage("Die Projektdatei \"" + filename + "\" wurde nicht gefunden.");

            // PreserveWhitespace keeps leading and trailing spaces in persistent data text, so
            // InnerText returns exactly what Save wrote.
            XmlDocument doc = new XmlDocument { PreserveWhitespace = true };
            try
            {
                doc.Load(filename);
            }
            catch (XmlException ex)
            {
                // The file exists but is not well-formed XML.
                throw new QuaneVelExceptionUserMessage("Die Datei \"" + filename + "\" ist keine QuaneVel Projektdatei.", ex);
            }
            // The XML is well-formed but its root is not the project root, so another kind of XML
            // file is rejected here.
            if (doc.DocumentElement == null || doc.DocumentElement.Name != CROOT)
            {
                throw new QuaneVelExceptionUserMessage("Die Datei \"" + filename + "\" ist keine QuaneVel Projektdatei.");
            }
            return doc;
        }

        /// <summary>
        /// Fills the kernel's emptied project, plant and database from the document.
        /// </summary>
        internal static void Read(XmlDocument doc, clsQuaneVelKernel kernel)
        {
            XmlElement root = doc.DocumentElement;
            clsProject project = kernel.ProjectInt;
            // Only top-level ProjectNode elements are matched here; ReadProjectNode handles the
            // nested ones itself.
            foreach (XmlElement elem in Elements(root, CPROJECTNODES, CPROJECTNODE)) ReadProjectNode(elem, project, null);

            clsPlant plant = kernel.PlantInt;
            // Plant nodes are read after all project nodes, so project.GetNode can resolve every
            // saved ProjectNode id.
            foreach (XmlElement elem in Elements(root, CPLANTNODES, CPLANTNODE)) ReadPlantNode(elem, plant, null, project);

            clsDatabase database = kernel.DatabaseInt;
            // The database is reset before it is filled; the project and plant are not reset in
            // this method.
            database.Reset();
            foreach (XmlElement elem in Elements(root, CPERSISTENTOBJECTS, CPERSISTENTOBJECT))
            {
                clsPersistentDataItem item = database.GetItem(elem.GetAttribute("Descriptor"));
                ReadItemContent(elem, item);
                // Clears the changed flag so that data just loaded does not count as a user
                // change.
                item.SetChanged(false);
            }
        }

        private static void ReadProjectNode(XmlElement elem, clsProject project, clsProjectNode parent)
        {
            clsProjectNode node = new clsProjectNode(project, elem.GetAttribute("Id"), elem.GetAttribute("CatalogueId"),
                                                     elem.GetAttribute("DeviceObject"), elem.GetAttribute("DeviceName"),
                                                     ReadDate(elem, "CreationDate"));
            // The catalogue node is looked up by the CatalogueId the node was just built with.
            node.SetCatalogueObject(project.Kernel.CatalogueInt.GetNode(node.CatalogueId));
            node.SetData(elem.GetAttribute("Tagname"), elem.GetAttribute("Comment"), elem.GetAttribute("Address"),
                         elem.GetAttribute("SortKey"), elem.GetAttribute("Visible") != "false", ReadDate(elem, "ChangeDate"));
            foreach (XmlElement data in Elements(elem, CPERSISTENTDATA))
            {
                // Assigning through the indexer means that with duplicate descriptors the last
                // element wins.
                node.PersistentDataInt[data.GetAttribute("Descriptor")] = data.InnerText;
            }
            // The node is inserted before its children are read, so each child's parent is already
            // in the project when the child is inserted.
            project.Insert(node, parent);
            foreach (XmlElement child in Elements(elem, CPROJECTNODE)) ReadProjectNode(child, project, node);
        }

        private static void ReadPlantNode(XmlElement elem, clsPlant plant, clsPlantNode parent, clsProject project)
        {
            clsPlantNode node = new clsPlantNode(plant, elem.GetAttribute("Id"), elem.GetAttribute("Caption"), ReadDate(elem, "CreationDate"));
            node.SetChangeDate(ReadDate(elem, "ChangeDate"));
            node.SetProjectNode(project.GetNode(elem.GetAttribute("ProjectNode")));
            foreach (XmlElement icon in Elements(elem, CICON))
            {
                node.SetIcon(new Icon(new MemoryStream(Convert.FromBase64String(icon.InnerText))));
            }
            // Plant nodes are attached directly to the root list or to the parent's ChildList,
            // keeping the file order.
            node.ParentNode = parent;
            if (parent == null) plant.RootNodes.Add(node); else parent.ChildList.Add(node);
            foreach (XmlElement child in Elements(elem, CPLANTNODE)) ReadPlantNode(child, plant, node, project);
        }

        private static void ReadItemContent(XmlElement elem, clsPersistentDataItem item)
        {
            // With several Value elements the last one wins; with none, the item's Value is left
            // as it is.
            foreach (XmlElement value in Elements(elem, CVALUE)) item.Value = value.InnerText;
            foreach (XmlElement child in Elements(elem, CITEM))
            {
                // Each child item is created with a null value and then filled recursively from
                // its own Value and Item elements.
                ReadItemContent(child, (clsPersistentDataItem)item.AddItem(child.GetAttribute("Name"), null));
            }
        }

        private static DateTime ReadDate(XmlElement elem, string attribute)
        {
            string value = elem.GetAttribute(attribute);
            // An empty or missing date attribute falls back to the load time; for example, a node
            // saved without CreationDate gets the current time.
            return value == "" ? DateTime.Now : XmlConvert.ToDateTime(value, XmlDateTimeSerializationMode.RoundtripKind);
        }

        /// <summary>
        /// The child elements of the given names, one level after the other.
        /// </summary>
        private static List<XmlElement> Elements(XmlElement parent, params string[] path)
        {
            // The list starts at the parent and each name steps one level down, keeping only
            // direct child elements of that name. For Elements(root, "PlantNodes", "PlantNode"),
            // the first step collects root's PlantNodes children and the second their PlantNode
            // children. An empty path returns just the parent, and text or whitespace nodes are
            // never returned.
            List<XmlElement> list = new List<XmlElement> { parent };
            foreach (string name in path)
            {
                List<XmlElement> next = new List<XmlElement>();
                foreach (XmlElement elem in list)
                {
                    foreach (XmlNode child in elem.ChildNodes)
                    {
                        if (child is XmlElement && child.Name == name) next.Add((XmlElement)child);
                    }
                }
                list = next;
            }
            return list;
        }

        #endregion
    }
}
