/*
 * Keeps the copies of project nodes in a list that is locked on each access. BeginAddProjectNode
 * finds the kernel's own project node by id, wraps it in a clsClipboardNode, adds it and makes it
 * the kernel's selected clipboard node. The add completes before the method returns: it reports
 * through AddClipboardNodeEvent, and the copy's id is read back with EndAddProjectNode. GetNode
 * searches the copies and all their children for an id.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Exceptions;
using JALREFEN.Interfaces;
using PWUtil5;
using SOLRIREL.General;

namespace SOLRIREL.Clipboard
{
    /// <summary>
    /// Copies of project nodes (with their children and persistent data) for Edit > Copy, Cut and
    /// Paste. The copy last added is the selected clipboard node that Paste takes.
    /// </summary>
    public class clsClipboard : IQuaneVelClipboard
    {
        internal const string CCLIPBOARDID = "{3C8D5A17-E2F4-4B69-8B0D-94A1E6C2F573}";

        private readonly clsQuaneVelKernel m_Kernel;
        private readonly List<clsClipboardNode> m_Nodes = new List<clsClipboardNode>();

        internal clsClipboard(clsQuaneVelKernel kernel)
        {
            m_Kernel = kernel;
        }

        public string Id { get { return CCLIPBOARDID; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_OTHERS; } }

        public event EventHandler<QuaneVelEventActionClipboardNodeArgs> AddClipboardNodeEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> ClearEvent;

        /// <summary>
        /// Adds a copy of the project node and selects it; returns the copy's id.
        /// </summary>
        public IAsyncResult BeginAddProjectNode(string invokeid, IQuaneVelProjectNode projectnode, AsyncCallback callback, object state)
        {
            // The node is looked up by id in the kernel's project, so a node passed from elsewhere
            // counts only if the project holds a node with the same id.
            Project.clsProjectNode node = projectnode == null ? null : m_Kernel.ProjectInt.GetNode(projectnode.Id);
            if (node == null)
            {
                Exception ex = new QuaneVelExceptionUserMessage("Kein Projektknoten zum Kopieren.");
                AddClipboardNodeEvent?.Invoke(this, new QuaneVelEventActionClipboardNodeArgs(invokeid, false, ex, null));
                // On failure, the event carries the user-message exception and the result is an
                // empty id; nothing is added or selected.
                return clsAsyncAction.Completed("", callback, state);
            }

            clsClipboardNode clipnode = new clsClipboardNode(node, null);
            // Each call adds a new copy, even of a node copied before, and the newest copy is
            // always last in the list.
            lock (m_Nodes) { m_Nodes.Add(clipnode); }
            AddClipboardNodeEvent?.Invoke(this, new QuaneVelEventActionClipboardNodeArgs(invokeid, true, null, clipnode));
            // The selection is started without a callback, and its result is not awaited here.
            m_Kernel.BeginSetSelectedClipboardNode(invokeid, clipnode, null, null);
            return clsAsyncAction.Completed(clipnode.Id, callback, state);
        }

        public string EndAddProjectNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<string>(asyncResult);
        }

        public ReadOnlyCollection<IQuaneVelClipboardNode> Collection
        {
            // Returns a snapshot of the top-level copies only; their children are reached through
            // GetNode or through the nodes themselves.
            get { lock (m_Nodes) { return m_Nodes.Cast<IQuaneVelClipboardNode>().ToList().AsReadOnly(); } }
        }

        public IQuaneVelClipboardNode GetClipboardNode(string id)
        {
            return GetNode(id);
        }

        /// <summary>
        /// A copy or one of its children.
        /// </summary>
        internal clsClipboardNode GetNode(string id)
        {
            lock (m_Nodes)
            {
                // The stack is filled in list order, so the newest copy is searched first, depth
                // first: with copies [A, B], B and its whole subtree are checked before A. An
                // unknown id, or null, ends with null.
                Stack<clsClipboardNode> stack = new Stack<clsClipboardNode>(m_Nodes);
                while (stack.Count > 0)
                {
                    clsClipboardNode node = stack.Pop();
                    if (node.Id == id) return node;
                    foreach (clsClipboardNode child in node.ChildList) stack.Push(child);
                }
            }
            return null;
        }

        public IAsyncResult BeginClear(string invokeid, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndClear(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public ReadOnlyCollection<IQuaneVelClipboardNode> GetClipboardtNodeByTag(string tagname)
        {
            throw new NotImplementedException();
        }
    }
}
