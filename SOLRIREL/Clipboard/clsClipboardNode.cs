/*
 * Takes a snapshot of a project node and, recursively, of its whole subtree, so that the snapshot
 * can later be pasted as new project nodes. The constructor copies the node's descriptive fields.
 * It turns each key/value pair of the node's persistent data into a child item of
 * m_PersistentData. It builds a clsClipboardNode for each child, with itself as the parent. The
 * properties have private setters and are written only in the constructor.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using PWUtil5;

namespace SOLRIREL.Clipboard
{
    /// <summary>
    /// The copy of a project node as it was when copied. Its PersistentData holds one item per
    /// descriptor, named by the descriptor's id, with the node's data for it as value.
    /// </summary>
    public class clsClipboardNode : IQuaneVelClipboardNode
    {
        /// <summary>
        /// A new id from clsGuid at construction, not the id of the project node that was copied.
        /// </summary>
        private readonly string m_Id = clsGuid.GetGuid(false);
        /// <summary>
        /// null for the top node of a copy; Parents is then empty.
        /// </summary>
        private readonly clsClipboardNode m_Parent;
        private readonly List<clsClipboardNode> m_Children = new List<clsClipboardNode>();
        /// <summary>
        /// A holder item whose child items carry the copied data; its own value stays null.
        /// </summary>
        private readonly Database.clsPersistentDataItem m_PersistentData = new Database.clsPersistentDataItem("PersistentData", null);
        private readonly IQuaneVelCatalogueNode m_CatalogueObject;
        private readonly Icon m_Icon;
        private readonly DateTime m_CreationDate;

        /// <summary>
        /// Copies this node, then recurses into node.ChildList, so copying one node copies its
        /// entire subtree in the same child order.
        /// </summary>
        internal clsClipboardNode(Project.clsProjectNode node, clsClipboardNode parent)
        {
            m_Parent = parent;
            m_CatalogueObject = node.CatalogueObject;
            m_Icon = node.Icon;
            m_CreationDate = node.CreationDate;
            CatalogueId = node.CatalogueId;
            DeviceObjectId = node.DeviceObjectId;
            DeviceName = node.DeviceName;
            Caption = node.Caption;
            Tagname = node.Tagname;
            Comment = node.Comment;
            Address = node.Address;
            SortKey = node.SortKey;
            Visible = node.Visible;
            // Each pair becomes one child item named by its key, added in the order the project
            // node enumerates them.
            foreach (KeyValuePair<string, string> data in node.PersistentDataInt)
            {
                m_PersistentData.AddItem(data.Key, data.Value);
            }
            foreach (Project.clsProjectNode child in node.ChildList)
            {
                m_Children.Add(new clsClipboardNode(child, this));
            }
        }

        internal string CatalogueId { get; private set; }
        internal string DeviceObjectId { get; private set; }
        internal string SortKey { get; private set; }
        /// <summary>
        /// The live list, which clsProject.InsertFromClipboard walks to paste the children.
        /// </summary>
        internal List<clsClipboardNode> ChildList { get { return m_Children; } }

        public string Id { get { return m_Id; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWPROJECTNODE; } }

        public string Address { get; private set; }

        public string Caption { get; private set; }

        public event EventHandler<QuaneVelEventBaseArgs> CaptionEvent;

        public IQuaneVelCatalogueNode CatalogueObject { get { return m_CatalogueObject; } }

        public ReadOnlyCollection<IQuaneVelClipboardNode> Children
        {
            // Builds a new read-only list on each call, so changes to m_Children after the call do
            // not show in it.
            get { return m_Children.Cast<IQuaneVelClipboardNode>().ToList().AsReadOnly(); }
        }

        public string Comment { get; private set; }

        public DateTime CreationDate { get { return m_CreationDate; } }

        public string DeviceName { get; private set; }

        public Icon Icon { get { return m_Icon; } }

        public ReadOnlyCollection<IQuaneVelClipboardNode> Parents
        {
            get
            {
                List<IQuaneVelClipboardNode> parents = new List<IQuaneVelClipboardNode>();
                // At most one entry: the node this one was copied under.
                if (m_Parent != null) parents.Add(m_Parent);
                return parents.AsReadOnly();
            }
        }

        public IQuaneVelPersistentDataItem PersistentData { get { return m_PersistentData; } }

        public string Tagname { get; private set; }

        public QuaneVelEnumProjectNodeTyp NodeTyp { get { return QuaneVelEnumProjectNodeTyp.ID_DEVICE; } }

        public bool Visible { get; private set; }
    }
}
