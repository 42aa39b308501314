/*
 * Keeps the plant tree as a list of top nodes, each clsPlantNode holding its own children. It
 * finds nodes by walking the tree with AllNodes instead of keeping an index. Adding and removing
 * run synchronously. A valid-event lets listeners cancel, then the tree is changed and the changed
 * flag is set. A result event then reports the outcome, even for a cancel or a missing node. Plant
 * nodes point to project nodes by reference, and ReleaseProjectNode clears those references when a
 * project node goes away.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Exceptions;
using JALREFEN.Interfaces;
using PWUtil5;
using SOLRIREL.General;

namespace SOLRIREL.Plant
{
    /// <summary>
    /// The plant view of the project: a tree of named nodes (with an icon) that may each point to
    /// a project node; saved in the project file.
    /// </summary>
    public class clsPlant : IQuaneVelPlant
    {
        /// <summary>
        /// The fixed id this object reports through Id.
        /// </summary>
        internal const string CPLANTID = "{71D0E5B3-8A2C-4F64-B1C7-3E9A05D2C8B6}";

        /// <summary>
        /// Used to reset the selection after a removal.
        /// </summary>
        private readonly clsQuaneVelKernel m_Kernel;
        /// <summary>
        /// Only the top level; deeper nodes hang in their parents' ChildList.
        /// </summary>
        private readonly List<clsPlantNode> m_RootNodes = new List<clsPlantNode>();
        private bool m_Changed = false;

        internal clsPlant(clsQuaneVelKernel kernel)
        {
            m_Kernel = kernel;
        }

        public string Id { get { return CPLANTID; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_OTHERS; } }

        public event EventHandler<QuaneVelEventAddPlantNodeValidArgs> AddPlantNodeValidEvent;
        public event EventHandler<QuaneVelEventActionPlantNodeArgs> AddPlantNodeEvent;
        public event EventHandler<QuaneVelEventBaseArgs> ChangedEvent;
        public event EventHandler<QuaneVelEventActionPlantNodeArgs> MovePlantNodeEvent;
        public event EventHandler<QuaneVelEventRemovePlantNodeValidArgs> RemovePlantNodeValidEvent;
        public event EventHandler<QuaneVelEventActionPlantNodeArgs> RemovePlantNodeEvent;

        public bool Changed { get { return m_Changed; } }

        /// <summary>
        /// All plant nodes, each before its children.
        /// </summary>
        public ReadOnlyCollection<IQuaneVelPlantNode> Collection
        {
            // Rebuilt by a full tree walk on every call.
            get { return AllNodes().Cast<IQuaneVelPlantNode>().ToList().AsReadOnly(); }
        }

        public IQuaneVelPlantNode GetPlantNode(string id)
        {
            // A linear search over the whole tree; returns null when no node has this id.
            return AllNodes().FirstOrDefault(n => n.Id == id);
        }

        /// <summary>
        /// Adds a node under parent (null for the top) after previous; when previous is no child
        /// of parent the node goes to the end.
        /// </summary>
        public IAsyncResult BeginAddPlantNode(string invokeid, IQuaneVelPlantNode parent, IQuaneVelPlantNode previous, string caption, Icon icon, IQuaneVelProjectNode projnode, AsyncCallback callback, object state)
        {
            // Stays null when a listener cancels, so the result event reports failure and
            // EndAddPlantNode returns null.
            clsPlantNode node = null;
            QuaneVelEventAddPlantNodeValidArgs args = new QuaneVelEventAddPlantNodeValidArgs(invokeid, parent, previous, caption, icon, projnode);
            AddPlantNodeValidEvent?.Invoke(this, args);
            if (!args.Cancel)
            {
                // The parent is looked up by id to get this plant's own node. A parent not found
                // in the tree yields null, and the new node then goes to the top level.
                clsPlantNode parentnode = parent == null ? null : (clsPlantNode)GetPlantNode(parent.Id);
                // Gets a new id, an empty caption in place of null, and the current time as its
                // creation and change date.
                node = new clsPlantNode(this, clsGuid.GetGuid(false), caption ?? "", DateTime.Now);
                node.SetIcon(icon);
                node.SetProjectNode(projnode);
                List<clsPlantNode> list = parentnode == null ? m_RootNodes : parentnode.ChildList;
                // Example: with siblings [A, B, C], previous B gives idx 1 and the node is
                // inserted at 2, giving [A, B, X, C]. Previous A (idx 0) inserts at 1. A null
                // previous or one not found gives idx -1; idx + 1 is then 0, so the node goes to
                // the end.
                int idx = previous == null ? -1 : list.FindIndex(n => n.Id == previous.Id);
                list.Insert(idx + 1 > 0 ? idx + 1 : list.Count, node);
                // Set after insertion; Previous and BeginRemovePlantNode use it to find the
                // sibling list.
                node.ParentNode = parentnode;
                SetChanged(true);
            }
            // Raised for cancelled adds too, with success false and no node.
            AddPlantNodeEvent?.Invoke(this, new QuaneVelEventActionPlantNodeArgs(invokeid, node != null, null, node));
            return clsAsyncAction.Completed<IQuaneVelPlantNode>(node, callback, state);
        }

        public IQuaneVelPlantNode EndAddPlantNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<IQuaneVelPlantNode>(asyncResult);
        }

        /// <summary>
        /// Removes the node with its children.
        /// </summary>
        public IAsyncResult BeginRemovePlantNode(string invokeid, IQuaneVelPlantNode node, AsyncCallback callback, object state)
        {
            bool res = false;
            // Resolved by id, so a node from another tree or one already removed gives null and
            // the call returns false.
            clsPlantNode plantnode = node == null ? null : (clsPlantNode)GetPlantNode(node.Id);
            if (plantnode != null)
            {
                QuaneVelEventRemovePlantNodeValidArgs args = new QuaneVelEventRemovePlantNodeValidArgs(invokeid, plantnode);
                RemovePlantNodeValidEvent?.Invoke(this, args);
                if (!args.Cancel)
                {
                    // Removing the node from its sibling list drops its whole subtree, since the
                    // children hang only under it.
                    if (plantnode.ParentNode == null) m_RootNodes.Remove(plantnode); else plantnode.ParentNode.ChildList.Remove(plantnode);
                    SetChanged(true);
                    // Called only when something was actually removed.
                    m_Kernel.ResetSelection(invokeid, false);
                    res = true;
                }
            }
            // Always raised; for a missing node it carries success false and a null node.
            RemovePlantNodeEvent?.Invoke(this, new QuaneVelEventActionPlantNodeArgs(invokeid, res, null, plantnode));
            return clsAsyncAction.Completed(res, callback, state);
        }

        public bool EndRemovePlantNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginMovePlantNode(string invokeid, IQuaneVelPlantNode newparent, IQuaneVelPlantNode newprevious, IQuaneVelPlantNode node, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndMovePlantNode(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        #region Intern

        internal clsQuaneVelKernel Kernel { get { return m_Kernel; } }

        internal List<clsPlantNode> RootNodes { get { return m_RootNodes; } }

        private List<clsPlantNode> AllNodes()
        {
            List<clsPlantNode> list = new List<clsPlantNode>();
            // Declared null first so that the lambda can call itself by name for the recursion.
            Action<IEnumerable<clsPlantNode>> add = null;
            add = nodes =>
            {
                foreach (clsPlantNode n in nodes)
                {
                    // Each node is added before its children, so parents always precede their
                    // descendants in the list.
                    list.Add(n);
                    add(n.ChildList);
                }
            };
            add(m_RootNodes);
            return list;
        }

        internal void SetChanged(bool changed)
        {
            // Raises no event when the flag already has this value.
            if (m_Changed == changed) return;
            m_Changed = changed;
            ChangedEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }

        internal void Clear()
        {
            // Only empties the tree; the changed flag and the events are left untouched.
            m_RootNodes.Clear();
        }

        /// <summary>
        /// Plant nodes of a removed project node point to none.
        /// </summary>
        internal void ReleaseProjectNode(IQuaneVelProjectNode projnode)
        {
            foreach (clsPlantNode node in AllNodes())
            {
                // Compared by reference, so only plant nodes holding this same project node object
                // are cleared.
                if (node.ProjectNode == projnode) node.SetProjectNode(null);
            }
        }

        #endregion
    }
}
