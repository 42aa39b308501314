/*
 * Keeps the kernel's device catalogue as a list of clsCatalogueNode objects, locked on every
 * access. SetNodes replaces the list as a whole after a scan, and Save and Load write and read it
 * as an XML file. Each node becomes one element: its text fields, use-case letters and flags are
 * attributes, and its required and supported protocols are child elements. Load fills the
 * catalogue from the file before any scan, and SetNodes later merges a scan into it. Save clears
 * each node's changed flag once the node is written.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Xml;

using JALREFEN.Classes;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;

namespace SOLRIREL.Catalogue
{
    /// <summary>
    /// The device catalogue (the frame's device database): filled by a scan of the device-object
    /// add-ins, kept in an XML file with the visible state of each device type.
    /// </summary>
    public class clsCatalogue : IQuaneVelCatalogue
    {
        /// <summary>
        /// Save and Load must use the same element names, or a saved file reads back as an empty
        /// catalogue.
        /// </summary>
        private const string CROOT = "DeviceCatalogue";
        private const string CNODE = "CatalogueNode";
        private const string CREQUIRED = "RequiredProtocol";
        private const string CSUPPORTED = "SupportedProtocol";

        private readonly clsQuaneVelKernel m_Kernel;
        /// <summary>
        /// Every member locks this list itself, and callers only get copies (Collection) or single
        /// nodes (GetNode), so no caller enumerates it while SetNodes or Load changes it.
        /// </summary>
        private readonly List<clsCatalogueNode> m_Nodes = new List<clsCatalogueNode>();

        internal clsCatalogue(clsQuaneVelKernel kernel)
        {
            m_Kernel = kernel;
        }

        internal clsQuaneVelKernel Kernel { get { return m_Kernel; } }

        public ReadOnlyCollection<IQuaneVelCatalogueNode> Collection
        {
            // The list is copied under the lock, so the returned collection does not follow later
            // scans or loads, but its items are the live node objects.
            get { lock (m_Nodes) { return m_Nodes.Cast<IQuaneVelCatalogueNode>().ToList().AsReadOnly(); } }
        }

        internal clsCatalogueNode GetNode(string id)
        {
            // A null or empty id never matches, even a node whose Id is empty.
            if (string.IsNullOrEmpty(id)) return null;
            lock (m_Nodes) { return m_Nodes.FirstOrDefault(n => n.Id == id); }
        }

        /// <summary>
        /// Takes the nodes of a scan. A device type already known keeps its node object and its
        /// visible state; device types no longer delivered leave the catalogue.
        /// </summary>
        internal void SetNodes(IEnumerable<IQuaneVelCatalogueNode> scanned)
        {
            List<clsCatalogueNode> nodes = new List<clsCatalogueNode>();
            foreach (IQuaneVelCatalogueNode src in scanned)
            {
                // Null entries are skipped, and for a repeated id only the first node counts: a
                // scan delivering X, Y, X gives two nodes, with X filled from its first
                // occurrence.
                if (src == null || nodes.Any(n => n.Id == src.Id)) continue;
                // Reusing the known object keeps its visible and changed flags, which CopyFrom
                // leaves alone, and keeps valid any reference a caller already holds to it.
                clsCatalogueNode node = GetNode(src.Id) ?? new clsCatalogueNode(this, src.Id);
                node.CopyFrom(src);
                nodes.Add(node);
            }
            // The new list is built outside the lock and swapped in one step, so readers see
            // either the whole old catalogue or the whole new one.
            lock (m_Nodes)
            {
                m_Nodes.Clear();
                m_Nodes.AddRange(nodes);
            }
        }

        #region File

        internal void Save(string filename)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(filename));
            // Entitize writes line breaks inside attribute values as character references, which
            // survive parsing; literal line breaks in attributes would come back as spaces.
            XmlWriterSettings settings = new XmlWriterSettings { Indent = true, NewLineHandling = NewLineHandling.Entitize };
            using (XmlWriter writer = XmlWriter.Create(filename, settings))
            {
                writer.WriteStartDocument();
                writer.WriteStartElement(CROOT);
                lock (m_Nodes)
                {
                    foreach (clsCatalogueNode node in m_Nodes)
                    {
                        writer.WriteStartElement(CNODE);
                        writer.WriteAttributeString("Id", node.Id);
                        foreach (string field in clsCatalogueNode.CFIELDS)
                        {
                            string value;
                            // Missing or null fields are left out of the file, so after Load the
                            // node has no Data entry for them and its getter answers an empty
                            // string, as it did before saving.
                            if (node.Data.TryGetValue(field, out value) && value != null) writer.WriteAttributeString(field, value);
                        }
                        writer.WriteAttributeString("UseCases", node.UseCases);
                        writer.WriteAttributeString("PrivateNode", XmlConvert.ToString(node.PrivateNode));
                        writer.WriteAttributeString("Visible", XmlConvert.ToString(node.Visible));
                        WriteProtocols(writer, CREQUIRED, node.RequiredProtocolList);
                        WriteProtocols(writer, CSUPPORTED, node.SupportedProtocolList);
                        writer.WriteEndElement();
                        // The flag is cleared only once the node is written, so if the write fails
                        // partway, the nodes not yet written keep their changed state.
                        node.ChangedInt = false;
                    }
                }
                writer.WriteEndElement();
                writer.WriteEndDocument();
            }
        }

        private static void WriteProtocols(XmlWriter writer, string element, List<QuaneVelProtocol> protocols)
        {
            foreach (QuaneVelProtocol protocol in protocols)
            {
                writer.WriteStartElement(element);
                writer.WriteAttributeString("Id", protocol.Id ?? "");
                writer.WriteAttributeString("Name", protocol.Name ?? "");
                writer.WriteEndElement();
            }
        }

        /// <summary>
        /// Reads the catalogue file; without one the catalogue stays empty until the first scan.
        /// </summary>
        internal void Load(string filename)
        {
            lock (m_Nodes)
            {
                // The list is cleared first, so a missing file leaves the catalogue empty, and so
                // does a file that fails to parse, whose exception then leaves this method.
                m_Nodes.Clear();
                if (!File.Exists(filename)) return;

                XmlDocument doc = new XmlDocument();
                doc.Load(filename);
                foreach (XmlElement elem in doc.DocumentElement.SelectNodes(CNODE))
                {
                    clsCatalogueNode node = new clsCatalogueNode(this, elem.GetAttribute("Id"));
                    foreach (string field in clsCatalogueNode.CFIELDS)
                    {
                        if (elem.HasAttribute(field)) node.Data[field] = elem.GetAttribute(field);
                    }
                    node.UseCases = elem.GetAttribute("UseCases");
                    // PrivateNode is set only by an exact "true", so a missing attribute means
                    // false; Visible is cleared only by an exact "false", so a missing one means
                    // visible. The Int setters change the flags without raising the node's events.
                    node.PrivateNodeInt = elem.GetAttribute("PrivateNode") == "true";
                    node.VisibleInt = elem.GetAttribute("Visible") != "false";
                    foreach (XmlElement prot in elem.SelectNodes(CREQUIRED))
                    {
                        node.RequiredProtocolList.Add(new QuaneVelProtocol(prot.GetAttribute("Id"), prot.GetAttribute("Name")));
                    }
                    foreach (XmlElement prot in elem.SelectNodes(CSUPPORTED))
                    {
                        node.SupportedProtocolList.Add(new QuaneVelProtocol(prot.GetAttribute("Id"), prot.GetAttribute("Name")));
                    }
                    m_Nodes.Add(node);
                }
            }
        }

        #endregion

        #region IQuaneVelNodePersistentData

        public event EventHandler<QuaneVelEventActionPersistentDataArgs> GetPersistentDataEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetPersistentDataEvent;

        public IAsyncResult BeginGetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public string EndGetPersistentData(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public IAsyncResult BeginSetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, string data, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndSetPersistentData(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
