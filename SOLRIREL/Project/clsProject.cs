/*
 * Keeps the project in two structures. m_RootNodes and each node's ChildList form the tree, and
 * m_Nodes is a flat, locked list of every node used to find nodes by id. Insert and Detach are the
 * only places that keep the two in step. Each public Begin method does its work synchronously
 * inside try/catch and routes failures through ReportError. It returns an already completed result
 * whose End method gives true, a node id, or false/"" on failure. Adding, pasting, exchanging and
 * removing call the node's device object to load or unload its device. Connect, disconnect, upload
 * and download share NodeAction.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Exceptions;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using PWUtil5;
using SOLRIREL.General;

namespace SOLRIREL.Project
{
    /// <summary>
    /// The project tree of the kernel. Nodes without a parent stand directly under the host, the
    /// project itself; a node made from a catalogue node is handed to its device object, which
    /// creates, loads, connects, reads, writes and deletes the device behind it. Failures go to
    /// the kernel's error handler; the End method returns false or no node id.
    /// </summary>
    public class clsProject : IQuaneVelProject
    {
        /// <summary>
        /// The fixed id this object reports through Id.
        /// </summary>
        internal const string CPROJECTID = "{9E41B7C2-3D58-4F0A-A6E1-72C5D8B40F19}";

        /// <summary>
        /// Selects which device object call NodeAction makes and which events it raises.
        /// </summary>
        private enum enumNodeAction { Connect, Disconnect, Upload, Download }

        #region Variablen

        private readonly clsQuaneVelKernel m_Kernel;
        /// <summary>
        /// Every node of the project in arrival order; all access is locked on the list itself.
        /// </summary>
        private readonly List<clsProjectNode> m_Nodes = new List<clsProjectNode>();
        /// <summary>
        /// Nodes directly under the host; deeper nodes hang in their parents' ChildList.
        /// </summary>
        private readonly List<clsProjectNode> m_RootNodes = new List<clsProjectNode>();
        /// <summary>
        /// Stays empty until SetName gives the project a file.
        /// </summary>
        private string m_Name = "";
        private bool m_Changed = false;

        #endregion

        internal clsProject(clsQuaneVelKernel kernel)
        {
            m_Kernel = kernel;
        }

        #region Events

        public event EventHandler<QuaneVelEventActionProjectNodeArgs> AddProjectNodeEvent;
        public event EventHandler<QuaneVelEventCancelBaseArgs> AddProjectNodeValidEvent;
        public event EventHandler<QuaneVelEventBaseArgs> ChangedEvent;
        public event EventHandler<QuaneVelEventCancelProjectNodeArgs> ConnectProjectNodeValidEvent;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> ConnectNodeEvent;
        public event EventHandler<QuaneVelEventCancelProjectNodeArgs> DisconnectProjectNodeValidEvent;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> DisconnectNodeEvent;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> DownloadNodeEvent;
        public event EventHandler<QuaneVelEventCancelProjectNodeArgs> ExchangeProjectNodeValidEvent;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> ExchangeProjectNodeEvent;
        public event EventHandler<QuaneVelEventBaseArgs> NameChangeEvent;
        public event EventHandler<QuaneVelEventCancelProjectNodeArgs> RemoveProjectNodeValidEvent;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> RemoveProjectNodeEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> TriggerProjectChangeEvent;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> UploadNodeEvent;
        public event EventHandler<QuaneVelEventCancelProjectNodeArgs> MoveProjectNodeValidEvent;
        public event EventHandler<QuaneVelEventActionMoveProjectNodeArgs> MoveProjectNodeEvent;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> SortProjectNodesEvent;

        #endregion

        #region IQuaneVelDescriptor

        public string Id { get { return CPROJECTID; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_OTHERS; } }

        #endregion

        #region State

        /// <summary>
        /// The project file, "" while the project has none.
        /// </summary>
        public string Name { get { return m_Name; } }

        public bool Changed { get { return m_Changed; } }

        /// <summary>
        /// All nodes in the order they came into the project.
        /// </summary>
        public ReadOnlyCollection<IQuaneVelProjectNode> Collection
        {
            // A snapshot copied under the lock.
            get { lock (m_Nodes) { return m_Nodes.Cast<IQuaneVelProjectNode>().ToList().AsReadOnly(); } }
        }

        /// <summary>
        /// All nodes in tree order: each node before its children, siblings as sorted.
        /// </summary>
        public ReadOnlyCollection<IQuaneVelProjectNode> SortedCollection
        {
            // Built from the tree, not from m_Nodes, so it follows sorting and moves.
            get { return TreeOrder(m_RootNodes).Cast<IQuaneVelProjectNode>().ToList().AsReadOnly(); }
        }

        public IQuaneVelProjectNode GetProjectNode(string id)
        {
            return GetNode(id);
        }

        public ReadOnlyCollection<IQuaneVelProjectNode> GetProjectNodeByTag(string tagname)
        {
            // Exact, case-sensitive match; returns an empty list when no node has the tag.
            lock (m_Nodes) { return m_Nodes.Where(n => n.Tagname == tagname).Cast<IQuaneVelProjectNode>().ToList().AsReadOnly(); }
        }

        public IAsyncResult BeginTriggerProjectChange(string invokeid, AsyncCallback callback, object state)
        {
            // Only marks the project changed and reports success; it never fails.
            SetChanged(true);
            TriggerProjectChangeEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndTriggerProjectChange(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        #endregion

        #region Add

        public IAsyncResult BeginAddProjectNodeFromCatalogue(string invokeid, string parentid, string catalogueid, AsyncCallback callback, object state)
        {
            // Both flags default to false: no address trigger and no message box on failure.
            return BeginAddProjectNodeFromCatalogue(invokeid, parentid, catalogueid, false, false, callback, state);
        }

        public IAsyncResult BeginAddProjectNodeFromCatalogue(string invokeid, string parentid, string catalogueid, bool triggersetdeviceaddress, AsyncCallback callback, object state)
        {
            return BeginAddProjectNodeFromCatalogue(invokeid, parentid, catalogueid, triggersetdeviceaddress, false, callback, state);
        }

        /// <summary>
        /// Adds a node for the catalogue node under the parent ("" for the host); the device
        /// object of the catalogue node creates its device. Returns the new node's id, "" when
        /// cancelled or failed.
        /// </summary>
        public IAsyncResult BeginAddProjectNodeFromCatalogue(string invokeid, string parentid, string catalogueid, bool triggersetdeviceaddress, bool verbose, AsyncCallback callback, object state)
        {
            // Stays empty on any exception, so End returns "" for a cancel or a failure.
            string id = "";
            try
            {
                // The catalogue node and the parent are checked before AddValid, so listeners are
                // only asked about adds that can be resolved.
                IQuaneVelCatalogueNode cataloguenode = m_Kernel.CatalogueInt.GetNode(catalogueid);
                if (cataloguenode == null) throw new QuaneVelExceptionUserMessage("Der Gerätetyp \"" + catalogueid + "\" ist nicht im Gerätekatalog.");
                // An empty parentid gives null (the host); an unknown id throws.
                clsProjectNode parent = GetParent(parentid);
                AddValid(invokeid);

                clsProjectNode node = new clsProjectNode(this, clsGuid.GetGuid(false), cataloguenode);
                // The node enters the tree and m_Nodes before its device is loaded. LoadNewDevice
                // takes it out again on failure, so a failed add leaves the tree as it was.
                Insert(node, parent);
                LoadNewDevice(invokeid, node);
                // Reached only after a successful load, so a failed add neither marks the project
                // changed nor raises AddProjectNodeEvent.
                SetChanged(true);
                AddProjectNodeEvent?.Invoke(this, new QuaneVelEventActionProjectNodeArgs(invokeid, true, null, node));
                id = node.Id;
            }
            catch (Exception ex)
            {
                ReportError(ex, verbose);
            }
            // Already completed; EndAddProjectNodeFromCatalogue returns this id.
            return clsAsyncAction.Completed(id, callback, state);
        }

        public string EndAddProjectNodeFromCatalogue(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<string>(asyncResult);
        }

        /// <summary>
        /// Pastes a copy of the clipboard node and its children under the parent; the copies get
        /// new ids, and their device objects load the devices from the copied persistent data.
        /// </summary>
        public IAsyncResult BeginAddProjectNodeFromClipboard(string invokeid, string parentid, string clipboardnodeid, AsyncCallback callback, object state)
        {
            string id = "";
            try
            {
                // Looked up by the clipboard node's own id, which differs from the id of the
                // project node it was copied from.
                Clipboard.clsClipboardNode clipnode = m_Kernel.ClipboardInt.GetNode(clipboardnodeid);
                if (clipnode == null) throw new QuaneVelExceptionUserMessage("Der Eintrag \"" + clipboardnodeid + "\" ist nicht in der Zwischenablage.");
                clsProjectNode parent = GetParent(parentid);
                AddValid(invokeid);

                // Builds and inserts the whole pasted subtree before any device is loaded.
                clsProjectNode node = InsertFromClipboard(clipnode, parent);
                // Only the top node's failure removes the paste. Detach then takes out the whole
                // subtree, children included.
                LoadNewDevice(invokeid, node);
                // A child whose device does not load stays in the project, marked not loaded.
                foreach (clsProjectNode child in TreeOrder(node.ChildList))
                {
                    LoadDevice(invokeid, child);
                }
                SetChanged(true);
                // One AddProjectNodeEvent per pasted node, each parent before its children.
                foreach (clsProjectNode added in TreeOrder(new List<clsProjectNode> { node }))
                {
                    AddProjectNodeEvent?.Invoke(this, new QuaneVelEventActionProjectNodeArgs(invokeid, true, null, added));
                }
                id = node.Id;
            }
            catch (Exception ex)
            {
                // Paste errors are always shown to the user.
                ReportError(ex, true);
            }
            return clsAsyncAction.Completed(id, callback, state);
        }

        public string EndAddProjectNodeFromClipboard(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<string>(asyncResult);
        }

        private void AddValid(string invokeid)
        {
            QuaneVelEventCancelBaseArgs args = new QuaneVelEventCancelBaseArgs(invokeid);
            AddProjectNodeValidEvent?.Invoke(this, args);
            // A listener's cancel becomes an exception that ReportError passes over silently, so
            // the caller only sees the empty result.
            if (args.Cancel) throw new QuaneVelExceptionValidCancel();
        }

        private clsProjectNode InsertFromClipboard(Clipboard.clsClipboardNode clipnode, clsProjectNode parent)
        {
            // Each pasted node gets a new id and the current time as its creation date.
            clsProjectNode node = new clsProjectNode(this, clsGuid.GetGuid(false), clipnode.CatalogueId, clipnode.DeviceObjectId, clipnode.DeviceName, DateTime.Now);
            node.SetCatalogueObject(clipnode.CatalogueObject);
            node.SetData(clipnode.Tagname, clipnode.Comment, clipnode.Address, clipnode.SortKey, clipnode.Visible, DateTime.Now);
            foreach (IQuaneVelPersistentDataItem item in clipnode.PersistentData.Items)
            {
                // Each item value is stored as a string under the item's name, replacing any entry
                // of the same name.
                node.PersistentDataInt[item.Name] = Convert.ToString(item.Value);
            }
            // The node is inserted before its children are built, so each child's Insert finds its
            // parent already in the tree; m_Nodes gets the nodes parent first.
            Insert(node, parent);
            foreach (Clipboard.clsClipboardNode clipchild in clipnode.ChildList)
            {
                InsertFromClipboard(clipchild, node);
            }
            return node;
        }

        /// <summary>
        /// A node whose device cannot be created or loaded does not stay in the project.
        /// </summary>
        private void LoadNewDevice(string invokeid, clsProjectNode node)
        {
            try
            {
                // A node without a device object fails just like a failed load.
                if (node.DeviceObject == null) throw new QuaneVelExceptionUserMessage("Das Geräteobjekt von \"" + node.DeviceName + "\" ist nicht geladen.");
                if (!LoadDevice(invokeid, node)) throw new QuaneVelExceptionUserMessage("Das Gerät \"" + node.DeviceName + "\" konnte nicht angelegt werden.");
            }
            catch
            {
                // Whatever the failure, the node and its subtree leave the tree and m_Nodes; throw
                // then passes the same exception on with its stack intact.
                Detach(node);
                throw;
            }
        }

        #endregion

        #region Remove, move, sort, exchange

        /// <summary>
        /// Removes the node with its children, each device deleted by its device object first; a
        /// node whose device is not deleted stays, and so do its parents.
        /// </summary>
        public IAsyncResult BeginRemoveProjectNode(string invokeid, string id, AsyncCallback callback, object state)
        {
            // Stays false when the node is missing, when a listener cancels, or when a device
            // refuses deletion.
            bool res = false;
            try
            {
                clsProjectNode node = GetNode(id);
                if (node == null) throw new QuaneVelExceptionUserMessage("Der Projektknoten \"" + id + "\" ist nicht im Projekt.");
                QuaneVelEventCancelProjectNodeArgs args = new QuaneVelEventCancelProjectNodeArgs(invokeid, node);
                RemoveProjectNodeValidEvent?.Invoke(this, args);
                if (args.Cancel) throw new QuaneVelExceptionValidCancel();

                res = RemoveNode(invokeid, node);
                SetChanged(true);
                // The selection is reset only after a removal that did not throw.
                m_Kernel.ResetSelection(invokeid, false);
            }
            catch (Exception ex)
            {
                ReportError(ex, false);
            }
            return clsAsyncAction.Completed(res, callback, state);
        }

        public bool EndRemoveProjectNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        private bool RemoveNode(string invokeid, clsProjectNode node)
        {
            bool res = true;
            // Iterates a copy because the recursive call detaches each child from this same list,
            // and changing a List during foreach throws. Children go first, so the tree is removed
            // bottom up.
            foreach (clsProjectNode child in node.ChildList.ToList())
            {
                res &= RemoveNode(invokeid, child);
            }
            if (!res) return false;

            IQuaneVelDeviceObjectInt devobj = node.DeviceObject;
            // A false result from the device object throws. That stops the removal at this node,
            // so nodes removed before it stay removed.
            if (devobj != null && !devobj.EndUnloadProjectNode(devobj.BeginUnloadProjectNode(invokeid, node, true, null, null)))
            {
                throw new QuaneVelExceptionUserMessage("Das Gerät \"" + node.Caption + "\" konnte nicht gelöscht werden.");
            }
            // The node is detached first, then plant nodes pointing to it are cleared, then
            // RemoveProjectNodeEvent is raised.
            Detach(node);
            m_Kernel.PlantInt.ReleaseProjectNode(node);
            RemoveProjectNodeEvent?.Invoke(this, new QuaneVelEventActionProjectNodeArgs(invokeid, true, null, node));
            return true;
        }

        /// <summary>
        /// Moves the node with its children under the new parent ("" for the host); never under
        /// itself or one of its children.
        /// </summary>
        public IAsyncResult BeginMoveProjectNode(string invokeid, string id, string newparentid, AsyncCallback callback, object state)
        {
            bool res = false;
            try
            {
                clsProjectNode node = GetNode(id);
                if (node == null) throw new QuaneVelExceptionUserMessage("Der Projektknoten \"" + id + "\" ist nicht im Projekt.");
                clsProjectNode newparent = GetParent(newparentid);
                // Walks up from the new parent to the top; meeting the node means the target is
                // the node itself or one of its descendants. Example: moving A under its
                // grandchild C visits C, B, A and throws. An empty newparentid (the host) skips
                // the loop.
                for (clsProjectNode p = newparent; p != null; p = p.ParentNode)
                {
                    if (p == node) throw new QuaneVelExceptionUserMessage("\"" + node.Caption + "\" kann nicht unter sich selbst verschoben werden.");
                }
                QuaneVelEventCancelProjectNodeArgs args = new QuaneVelEventCancelProjectNodeArgs(invokeid, node);
                MoveProjectNodeValidEvent?.Invoke(this, args);
                if (args.Cancel) throw new QuaneVelExceptionValidCancel();

                // Saved before Detach clears ParentNode, for the move event.
                clsProjectNode oldparent = node.ParentNode;
                // The move leaves the device untouched; no device object is called.
                Detach(node);
                Insert(node, newparent);
                // Detach took the whole subtree out of m_Nodes but Insert put back only the node,
                // so the descendants are added again here. As a result, the moved subtree comes
                // last in Collection.
                foreach (clsProjectNode child in TreeOrder(node.ChildList))
                {
                    lock (m_Nodes) { m_Nodes.Add(child); }
                }
                SetChanged(true);
                MoveProjectNodeEvent?.Invoke(this, new QuaneVelEventActionMoveProjectNodeArgs(invokeid, true, null, node, oldparent, newparent));
                res = true;
            }
            catch (Exception ex)
            {
                ReportError(ex, false);
            }
            return clsAsyncAction.Completed(res, callback, state);
        }

        public bool EndMoveProjectNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// Sorts the children of the node ("" for the nodes under the host) by the node's sort
        /// key: "Address", "Tag", or else the caption.
        /// </summary>
        public IAsyncResult BeginSortProjectNodes(string invokeid, string id, bool sortascending, AsyncCallback callback, object state)
        {
            bool res = false;
            try
            {
                clsProjectNode parent = GetParent(id);
                // An empty id gives null, so the host's nodes are sorted.
                List<clsProjectNode> list = parent == null ? m_RootNodes : parent.ChildList;
                // The host has no sort key, so top-level nodes always sort by caption.
                string sortkey = parent == null ? "" : parent.SortKey;
                Func<clsProjectNode, string> key;
                // The key name is matched ignoring case, so "address" and "ADDRESS" both pick
                // Address.
                if (string.Equals(sortkey, "Address", StringComparison.OrdinalIgnoreCase)) key = n => n.Address;
                else if (string.Equals(sortkey, "Tag", StringComparison.OrdinalIgnoreCase)) key = n => n.Tagname;
                else key = n => n.Caption;

                // Values are compared in the current culture, ignoring case; OrderBy is stable, so
                // equal keys keep their previous order. Example: addresses "B2", "a1" sort
                // ascending to "a1", "B2".
                List<clsProjectNode> sorted = sortascending
                    ? list.OrderBy(key, StringComparer.CurrentCultureIgnoreCase).ToList()
                    : list.OrderByDescending(key, StringComparer.CurrentCultureIgnoreCase).ToList();
                // The list is refilled in place because it is the tree's own list (m_RootNodes or
                // the parent's ChildList); m_Nodes and Collection keep their order.
                list.Clear();
                list.AddRange(sorted);
                SetChanged(true);
                // For the host's nodes the event carries a null node.
                SortProjectNodesEvent?.Invoke(this, new QuaneVelEventActionProjectNodeArgs(invokeid, true, null, parent));
                res = true;
            }
            catch (Exception ex)
            {
                ReportError(ex, false);
            }
            return clsAsyncAction.Completed(res, callback, state);
        }

        public bool EndSortProjectNodes(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// Gives the node another device type: the old device is deleted and the device object of
        /// the new catalogue node creates the new one. Returns the node's id.
        /// </summary>
        public IAsyncResult BeginExchangeProjectNode(string invokeid, string id, string catalogueid, AsyncCallback callback, object state)
        {
            string res = "";
            try
            {
                clsProjectNode node = GetNode(id);
                if (node == null) throw new QuaneVelExceptionUserMessage("Der Projektknoten \"" + id + "\" ist nicht im Projekt.");
                IQuaneVelCatalogueNode cataloguenode = m_Kernel.CatalogueInt.GetNode(catalogueid);
                if (cataloguenode == null) throw new QuaneVelExceptionUserMessage("Der Gerätetyp \"" + catalogueid + "\" ist nicht im Gerätekatalog.");
                QuaneVelEventCancelProjectNodeArgs args = new QuaneVelEventCancelProjectNodeArgs(invokeid, node);
                ExchangeProjectNodeValidEvent?.Invoke(this, args);
                if (args.Cancel) throw new QuaneVelExceptionValidCancel();

                // The old device is deleted before anything on the node changes, so a refusal
                // leaves the node as it was.
                IQuaneVelDeviceObjectInt devobj = node.DeviceObject;
                if (devobj != null && !devobj.EndUnloadProjectNode(devobj.BeginUnloadProjectNode(invokeid, node, true, null, null)))
                {
                    throw new QuaneVelExceptionUserMessage("Das Gerät \"" + node.Caption + "\" konnte nicht gelöscht werden.");
                }
                // The data of the old device must not become the new device's.
                node.PersistentDataInt.Remove(node.DeviceObjectId);
                // The node keeps its id, its place in the tree and its other data; only its
                // catalogue object and its device change.
                node.SetLoaded(false);
                node.SetCatalogueObject(cataloguenode);
                // On failure the node is not detached: it stays with the new catalogue object,
                // marked not loaded, and the call returns "".
                if (!LoadDevice(invokeid, node)) throw new QuaneVelExceptionUserMessage("Das Gerät \"" + node.DeviceName + "\" konnte nicht angelegt werden.");
                SetChanged(true);
                ExchangeProjectNodeEvent?.Invoke(this, new QuaneVelEventActionProjectNodeArgs(invokeid, true, null, node));
                // The same id that was passed in.
                res = node.Id;
            }
            catch (Exception ex)
            {
                ReportError(ex, true);
            }
            return clsAsyncAction.Completed(res, callback, state);
        }

        public string EndExchangeProjectNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<string>(asyncResult);
        }

        #endregion

        #region Device actions

        /// <summary>
        /// Connects the node (with its children when childrenflag), or every node of the project
        /// for id "".
        /// </summary>
        public IAsyncResult BeginConnectNode(string invokeid, string id, bool childrenflag, bool verbose, AsyncCallback callback, object state)
        {
            // NodeAction runs to the end before the result is created, so the callback sees the
            // final outcome.
            return clsAsyncAction.Completed(NodeAction(invokeid, id, childrenflag, verbose, enumNodeAction.Connect), callback, state);
        }

        public bool EndConnectNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// Disconnects the node, or every connected node of the project for id "".
        /// </summary>
        public IAsyncResult BeginDisconnectNode(string invokeid, string id, bool verbose, AsyncCallback callback, object state)
        {
            return clsAsyncAction.Completed(NodeAction(invokeid, id, false, verbose, enumNodeAction.Disconnect), callback, state);
        }

        public bool EndDisconnectNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginUploadNode(string invokeid, string id, bool childrenflag, bool verbose, AsyncCallback callback, object state)
        {
            return clsAsyncAction.Completed(NodeAction(invokeid, id, childrenflag, verbose, enumNodeAction.Upload), callback, state);
        }

        public bool EndUploadNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginDownloadNode(string invokeid, string id, bool childrenflag, bool verbose, AsyncCallback callback, object state)
        {
            return clsAsyncAction.Completed(NodeAction(invokeid, id, childrenflag, verbose, enumNodeAction.Download), callback, state);
        }

        public bool EndDownloadNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public bool CancelConnect(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public bool CancelDisconnect(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public bool CancelDownload(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public bool CancelUpload(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Parents are connected before their children and disconnected after them.
        /// </summary>
        private bool NodeAction(string invokeid, string id, bool childrenflag, bool verbose, enumNodeAction action)
        {
            List<clsProjectNode> nodes;
            // An empty or null id means the whole project; for upload and download every node is
            // included and childrenflag is ignored.
            if (string.IsNullOrEmpty(id))
            {
                nodes = TreeOrder(m_RootNodes);
                // Connecting all skips nodes already online, and disconnecting all takes only the
                // online ones.
                if (action == enumNodeAction.Connect) nodes = nodes.Where(n => !IsConnected(n)).ToList();
                if (action == enumNodeAction.Disconnect) nodes = nodes.Where(IsConnected).ToList();
            }
            else
            {
                clsProjectNode node = GetNode(id);
                if (node == null)
                {
                    ReportError(new QuaneVelExceptionUserMessage("Der Projektknoten \"" + id + "\" ist nicht im Projekt."), verbose);
                    return false;
                }
                // With childrenflag the subtree is listed parent first; without it only the node
                // itself is acted on.
                nodes = childrenflag ? TreeOrder(new List<clsProjectNode> { node }) : new List<clsProjectNode> { node };
            }
            // Reversing tree order puts children before their parents. Example: A with child B
            // connects as A, B and disconnects as B, A.
            if (action == enumNodeAction.Disconnect) nodes.Reverse();

            bool res = true;
            foreach (clsProjectNode node in nodes)
            {
                QuaneVelEventCancelProjectNodeArgs args = new QuaneVelEventCancelProjectNodeArgs(invokeid, node);
                // Only connect and disconnect ask listeners first; no valid-event is raised for
                // upload and download.
                if (action == enumNodeAction.Connect) ConnectProjectNodeValidEvent?.Invoke(this, args);
                if (action == enumNodeAction.Disconnect) DisconnectProjectNodeValidEvent?.Invoke(this, args);
                // A cancelled node is skipped without a result event and does not lower the
                // result.
                if (args.Cancel) continue;

                bool ok = false;
                Exception error = null;
                // A failure on one node is caught here, so the loop goes on with the others.
                try
                {
                    IQuaneVelDeviceObjectInt devobj = node.DeviceObject;
                    if (devobj == null) throw new QuaneVelExceptionUserMessage("Das Geräteobjekt von \"" + node.Caption + "\" ist nicht geladen.");
                    switch (action)
                    {
                        case enumNodeAction.Connect:
                            ok = devobj.EndConnectNode(devobj.BeginConnectNode(invokeid, node, verbose, null, null));
                            // The online state changes only when the device object reports
                            // success.
                            if (ok) node.SetOnlineState(QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE);
                            break;
                        case enumNodeAction.Disconnect:
                            ok = devobj.EndDisconnectNode(devobj.BeginDisconnectNode(invokeid, node, verbose, null, null));
                            if (ok) node.SetOnlineState(QuaneVelEnumNodeOnlineState.ID_OSTATE_NOCONNECTION);
                            break;
                        case enumNodeAction.Upload:
                            ok = devobj.EndUploadNode(devobj.BeginUploadNode(invokeid, node, verbose, null, null));
                            // Only a successful upload marks the project changed; connect,
                            // disconnect and download leave the flag alone.
                            if (ok) SetChanged(true);
                            break;
                        case enumNodeAction.Download:
                            ok = devobj.EndDownloadNode(devobj.BeginDownloadNode(invokeid, node, verbose, null, null));
                            break;
                    }
                }
                catch (Exception ex)
                {
                    // Node errors go to the kernel's error handler against the node and are not
                    // shown, whatever verbose says.
                    error = ex;
                    m_Kernel.AddError(node, ex.Message);
                }
                // Any failed node makes the whole call false; an empty node list gives true.
                res &= ok;

                // Raised for failures too, carrying the caught exception.
                QuaneVelEventActionProjectNodeArgs done = new QuaneVelEventActionProjectNodeArgs(invokeid, ok, error, node);
                switch (action)
                {
                    case enumNodeAction.Connect: ConnectNodeEvent?.Invoke(this, done); break;
                    case enumNodeAction.Disconnect: DisconnectNodeEvent?.Invoke(this, done); break;
                    case enumNodeAction.Upload: UploadNodeEvent?.Invoke(this, done); break;
                    case enumNodeAction.Download: DownloadNodeEvent?.Invoke(this, done); break;
                }
            }
            return res;
        }

        private static bool IsConnected(clsProjectNode node)
        {
            // Only the connected-online state counts as connected.
            return node.OnlineState == QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE;
        }

        #endregion

        #region Intern

        internal clsQuaneVelKernel Kernel { get { return m_Kernel; } }

        internal List<clsProjectNode> RootNodes { get { return m_RootNodes; } }

        internal clsProjectNode GetNode(string id)
        {
            // null or empty means no node, which GetParent reads as the host.
            if (string.IsNullOrEmpty(id)) return null;
            lock (m_Nodes) { return m_Nodes.FirstOrDefault(n => n.Id == id); }
        }

        internal void SetName(string name)
        {
            // Raises no event when the name does not change.
            if (m_Name == name) return;
            m_Name = name;
            NameChangeEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }

        internal void SetChanged(bool changed)
        {
            // Raises ChangedEvent only when the flag flips.
            if (m_Changed == changed) return;
            m_Changed = changed;
            ChangedEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }

        /// <summary>
        /// Puts the node at the end of the parent's children (of the host's for null).
        /// </summary>
        internal void Insert(clsProjectNode node, clsProjectNode parent)
        {
            // No duplicate check: a node already in the tree must be detached before it is
            // inserted again.
            node.ParentNode = parent;
            // Appended at the end, so sorting is not kept for new or moved nodes.
            if (parent == null) m_RootNodes.Add(node); else parent.ChildList.Add(node);
            lock (m_Nodes) { m_Nodes.Add(node); }
        }

        /// <summary>
        /// Takes the node out of the tree; its children stay with it but leave the project's list.
        /// </summary>
        private void Detach(clsProjectNode node)
        {
            if (node.ParentNode == null) m_RootNodes.Remove(node); else node.ParentNode.ChildList.Remove(node);
            // Cleared so that a following Insert starts from a node with no parent.
            node.ParentNode = null;
            lock (m_Nodes)
            {
                // Removes the node and all its descendants from m_Nodes; the subtree's own
                // ChildLists stay as they are.
                foreach (clsProjectNode n in TreeOrder(new List<clsProjectNode> { node })) m_Nodes.Remove(n);
            }
        }

        /// <summary>
        /// Disconnects the connected devices (the disconnect events reach the windows), closes the
        /// project's devices (their device objects release them) and empties the tree.
        /// </summary>
        internal void Clear()
        {
            // A null id means every connected node, in reverse tree order, so children disconnect
            // before their parents; errors are not shown.
            NodeAction(clsGuid.GetGuid(false), null, false, false, enumNodeAction.Disconnect);
            foreach (clsProjectNode node in TreeOrder(m_RootNodes))
            {
                IQuaneVelDeviceObjectInt devobj = node.DeviceObject;
                // Nodes without a device object or whose device never loaded are not unloaded.
                if (devobj == null || !node.Loaded) continue;
                // Each unload failure is logged against its node and does not stop closing the
                // others.
                try
                {
                    devobj.EndUnloadProjectNode(devobj.BeginUnloadProjectNode(clsGuid.GetGuid(false), node, false, null, null));
                }
                catch (Exception ex)
                {
                    m_Kernel.AddError(node, ex.Message);
                }
            }
            // Both structures are emptied; Name and the changed flag are left for the caller.
            m_RootNodes.Clear();
            lock (m_Nodes) { m_Nodes.Clear(); }
        }

        /// <summary>
        /// Hands every node read from a project file to its device object; a node whose device is
        /// not loaded stays in the project, marked not loaded.
        /// </summary>
        internal void LoadDevices(string invokeid)
        {
            // In tree order, so each parent is loaded before its children.
            foreach (clsProjectNode node in TreeOrder(m_RootNodes))
            {
                try
                {
                    // A load that returns false only marks the node not loaded and logs nothing;
                    // only exceptions are logged.
                    if (node.DeviceObject == null) throw new QuaneVelExceptionUserMessage("Das Geräteobjekt von \"" + node.Caption + "\" ist nicht geladen.");
                    LoadDevice(invokeid, node);
                }
                catch (Exception ex)
                {
                    m_Kernel.AddError(node, ex.Message);
                }
            }
        }

        private bool LoadDevice(string invokeid, clsProjectNode node)
        {
            IQuaneVelDeviceObjectInt devobj = node.DeviceObject;
            // Without a device object the Loaded flag is left as it was.
            if (devobj == null) return false;
            bool loaded = devobj.EndLoadProjectNode(devobj.BeginLoadProjectNode(invokeid, node, null, null));
            // Loaded always holds the result of the latest load attempt.
            node.SetLoaded(loaded);
            return loaded;
        }

        /// <summary>
        /// After a catalogue scan the nodes point to the catalogue's nodes again.
        /// </summary>
        internal void RelinkCatalogue()
        {
            lock (m_Nodes)
            {
                foreach (clsProjectNode node in m_Nodes)
                {
                    // A catalogue id that the catalogue no longer has leaves the node with its old
                    // catalogue object.
                    IQuaneVelCatalogueNode cataloguenode = m_Kernel.CatalogueInt.GetNode(node.CatalogueId);
                    if (cataloguenode != null) node.SetCatalogueObject(cataloguenode);
                }
            }
        }

        internal static List<clsProjectNode> TreeOrder(IEnumerable<clsProjectNode> nodes)
        {
            List<clsProjectNode> list = new List<clsProjectNode>();
            // Pre-order depth-first: each node, then its subtree, then its next sibling. Example:
            // roots A (children B, C) and D give A, B, C, D.
            foreach (clsProjectNode node in nodes)
            {
                list.Add(node);
                list.AddRange(TreeOrder(node.ChildList));
            }
            return list;
        }

        private clsProjectNode GetParent(string parentid)
        {
            // Empty means the host and is not an error.
            if (string.IsNullOrEmpty(parentid)) return null;
            clsProjectNode parent = GetNode(parentid);
            // An unknown id throws instead of falling back to the host.
            if (parent == null) throw new QuaneVelExceptionUserMessage("Der Projektknoten \"" + parentid + "\" ist nicht im Projekt.");
            return parent;
        }

        /// <summary>
        /// A cancel is no error; others go to the error handler and, verbose, to the user.
        /// </summary>
        private void ReportError(Exception ex, bool verbose)
        {
            // Cancels from a valid-event or from the user are neither logged nor shown.
            if (ex is QuaneVelExceptionValidCancel || ex is QuaneVelExceptionUserCancel) return;
            // Logged against the project itself, not against a node.
            m_Kernel.AddError(this, ex.Message);
            // When shown, it appears as a critical message with only an OK button.
            if (verbose) m_Kernel.ShowMessage(ex.Message, QuaneVelEnumMessageTypes.ID_MSG_OKONLY | QuaneVelEnumMessageTypes.ID_MSG_CRITICAL);
        }

        #endregion
    }
}
