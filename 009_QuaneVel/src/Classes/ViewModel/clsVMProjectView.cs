/*
 * Keeps a flat, bindable list of project items that mirrors the core project tree, and turns the
 * core's project, node and selection events into changes to that list. A full rebuild builds a new
 * item list from the root project nodes down, then swaps it into the live list on the GUI thread.
 * Single add and remove events change the live list in place. Each item carries a Level and a
 * ChildList, so the tree shape is kept even though the list is flat, with a child inserted
 * directly after its parent's item. Items can also be checked for multi-selection; the checked set
 * drives a status text and a context menu whose commands pass the checked project nodes to the
 * use-case module.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using QuaneVel.Classes.Data;
using TorneRo;
using JALREFEN;
using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using PWUtil.WPF.Classes.Action;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil5;
using PWVMHelpers;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMProjectView : clsVMProjectViewBase
    {
        #region Private Fields

        private clsVMNodeItem m_SelectedItem;
        /// <summary>
        /// Lock taken by selection, lookup, add and remove while they walk or change m_NodeList.
        /// </summary>
        private object m_NodeListLockObject = new object();
        /// <summary>
        /// One collection instance for the whole lifetime: RefreshList empties and refills it
        /// rather than replacing it, so bindings to NodeList stay attached.
        /// </summary>
        private ObservableCollection<clsVMNodeItem> m_NodeList = new ObservableCollection<clsVMNodeItem>();
        private bool m_ReducedView;
        /// <summary>
        /// Cached status text. Null marks it stale, and the SelectStateText getter rebuilds it on
        /// the next read.
        /// </summary>
        private string m_SelectStateText = "";
        /// <summary>
        /// True from a before-new or before-open project event until the matching project event.
        /// While it is set, single node add and remove events are ignored, because a full rebuild
        /// follows.
        /// </summary>
        private bool m_ProjectActionActive;
        /// <summary>
        /// Mutes the per-item CheckChanged handler during bulk check changes and rebuilds, so the
        /// status text is refreshed once afterwards instead of once per item.
        /// </summary>
        private bool m_CheckChangeBlocked;
        /// <summary>
        /// Kept as one delegate instance so that the -= in NodeRemove and RefreshList detaches
        /// exactly the handler that NodeAdd attached.
        /// </summary>
        private EventHandler m_NodeItemCheckChangedCallback;

        #endregion

        #region Constructor

        public clsVMProjectView() : base()
        {
            AdvancedView = false;
            IsSelectModeActive = false;

            // Node-level changes patch the list in place; the handlers drop any node that is not a
            // device node.
            PWApp.SOLRIREL.Project.AddProjectNodeEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs>(Project_AddProjectNodeEvent);
            PWApp.SOLRIREL.Project.RemoveProjectNodeEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs>(Project_RemoveProjectNodeEvent);

            // The before and after events bracket a new or opened project: the before handler
            // mutes single node events, and the after handler rebuilds the whole list.
            PWApp.SOLRIRELAction.BeforeNewProjectEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventBeforeActionProjectArgs>(SOLRIRELAction_BeforeProjectEvent);
            PWApp.SOLRIRELAction.BeforeOpenProjectEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventBeforeActionProjectArgs>(SOLRIRELAction_BeforeProjectEvent);
            PWApp.SOLRIRELAction.NewProjectEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs>(SOLRIRELAction_ProjectEvent);
            PWApp.SOLRIRELAction.OpenProjectEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs>(SOLRIRELAction_ProjectEvent);

            // Selection changes made anywhere in the core come back here to keep SelectedItem in
            // step.
            PWApp.SOLRIREL.SetSelectedProjectNodeEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs>(SOLRIREL_SetSelectedProjectNodeEvent);

            PWApp.ProjectViewSortChanged += new EventHandler(PWApp_ProjectViewSortChanged);

            CommandShowDefaultUI = new clsCommand(CommandShowDefaultUI_Action);
            CommandShowDevicePopup = new clsCommand(CommandShowDevicePopup_Action);

            // Starts with the no-selection text, which holds until a check change marks it stale.
            m_SelectStateText = ((App)Application.Current).GetString(enumItemText.MultiSelectNoDevicesSelected);

            m_NodeItemCheckChangedCallback = new EventHandler(NodeItem_CheckChanged);
        }

        #endregion

        #region Public Properties

        public System.Windows.Input.ICommand CommandShowDefaultUI { get; private set; }
        public System.Windows.Input.ICommand CommandShowDevicePopup { get; private set; }
        public ObservableCollection<clsVMNodeItem> NodeList => m_NodeList;

        /// <summary>
        /// Every access goes through the running App, and the constructor subscribes through it, so
        /// Application.Current must already be the App with PWApp set before this object is built.
        /// </summary>
        public clsQuaneVelApplication PWApp => ((App)Application.Current).PWApp;

		#endregion

		#region Properties
        
        public bool ReducedView
        {
            get => m_ReducedView;
            set
            {
                // Raises a change notification only when the value actually changes.
                if (m_ReducedView != value)
                {
                    m_ReducedView = value;
                    OnPropertyChanged(nameof(ReducedView));
                }
            }
        }

		/// <summary>
		/// Setting the selection marks exactly one item as selected, or none for null, and forwards
		/// the node to the core so other views follow. The core's answer comes back through
		/// SOLRIREL_SetSelectedProjectNodeEvent, which writes the field directly rather than this
		/// setter, so the selection is not sent back to the core a second time.
		/// </summary>
		public clsVMNodeItem SelectedItem
        {
            get { return m_SelectedItem; }
            set
            {
                if (m_SelectedItem != value)
                {
                    m_SelectedItem = value;

                    // Every item is compared with the new value, so at most one item carries
                    // IsSelected, and a null value clears them all.
                    lock (m_NodeListLockObject)
                    {
                        foreach (clsVMNodeItem n in m_NodeList)
                        {
                            clsVMNodeItemBase nb = n as clsVMNodeItemBase;
                            nb.IsSelected = (nb == m_SelectedItem);
                        }
                    }

                    IQuaneVelProjectNode pn = null;
                    if (value != null)
                    {
                        pn = value.ProjectNode;
                    }
                    // The selected project node, or null to clear the selection, goes to the core.
                    // End is called only when Begin returned a result handle.
                    var res = PWApp.SOLRIREL.BeginSetSelectedProjectNode(clsGuid.GetGuid(), pn, null, null);
                    if (res != null)
                    {
                        PWApp.SOLRIREL.EndSetSelectedProjectNode(res);
                    }

                    OnPropertyChanged("SelectedItem");
                }
            }
        }

        public string SelectStateText
        {
            get
            {
                // Rebuilt on demand from the checked items and the list size. For example, 3
                // checked items out of 10 give the selected-count message filled with "3" and
                // "10".
                if (m_SelectStateText == null)
                {
                    var l = GetSelectedItems();
                    if (l == null)
                    {
                        m_SelectStateText = ((App)Application.Current).GetString(enumItemText.MultiSelectNoDevicesSelected);
                    }
                    else
                    {
                        m_SelectStateText = ((App)Application.Current).GetString(enumItemText.MultiSelectNumberOfSelectedDevices, l.Count.ToString(), m_NodeList.Count.ToString());
                    }
                }
                return m_SelectStateText;
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Depth-first search by Systemtag through an item and its ChildList. The first match stops
        /// the walk; the result is null when nothing matches.
        /// </summary>
        private clsVMNodeItem GetItemByProjectnodeId(clsVMNodeItem item, string id)
        {
            clsVMNodeItem ret = null;
            if (item.Systemtag == id)
            {
                ret = item;
            }
            else
            {
                foreach (clsVMNodeItem i in item.ChildList)
                {
                    ret = GetItemByProjectnodeId(i, id);
                    if (ret != null)
                    {
                        break;
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Starts the search from each entry of the flat list in order and returns the first hit,
        /// or null when no item has that id.
        /// </summary>
        public clsVMNodeItem GetItemByProjectnodeId(string id)
        {
            clsVMNodeItem ret = null;

            lock(m_NodeListLockObject)
            {
                foreach (clsVMNodeItem i in m_NodeList)
                {
                    ret = GetItemByProjectnodeId(i, id);
                    if (ret != null)
                    {
                        break;
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Builds the multi-select menu from the checked items in three groups: connect/disconnect,
        /// upload/download, then remove, followed by select-all and unselect-all. A group boundary
        /// only sets the pending sep flag. The separator is inserted just before the next entry
        /// that is actually added, so an empty group leaves no leading or doubled separator.
        /// </summary>
        public ContextMenu GetMultiSelectMenu()
        {
            var menu = new ContextMenu();
            clsAction action = null;
            var items = GetSelectedItems();
            int entriesAdded = 0;
            bool sep = false;
            if (items.Count > 0)
            {
                // Read once, so the remove entry is judged against a single diagnosis state.
                bool diagActive = PWApp.SOLRIREL.Diagnosis.Active;

                // Connect is offered when at least one checked item is Offline or OnlineBuild and
                // its catalogue object supports the Connect use case. One such item is enough,
                // hence the break.
                action = new clsAction(((App)Application.Current).GetString(enumItemText.MultiSelectConnectDevices), false, CommandConnectSelectedDevices_Action);
                foreach (var item in items)
                {
                    if (item.ProjectNode.OnlineState == QuaneVelEnumNodeOnlineState.Offline || item.ProjectNode.OnlineState == QuaneVelEnumNodeOnlineState.OnlineBuild)
                    {
                        if (item.ProjectNode.CatalogueObject.UseCaseSupported(QuaneVelEnumDeviceUseCase.Connect))
                        {
                            action.EnabledFlag = true;
                            break;
                        }
                    }
                }
                if (action.EnabledFlag)
                {
                    if (sep)
                    {
                        menu.Items.Add(new Separator());
                        sep = false;
                    }
                    menu.Items.Add(action.GetMenuItem());
                    entriesAdded++;
                }

                // Disconnect needs only one checked item that is Online or TBD; no use-case check
                // is made for it.
                action = new clsAction(((App)Application.Current).GetString(enumItemText.MultiSelectDisconnectDevices), false, CommandDisconnectSelectedDevices_Action);
                foreach (var item in items)
                {
                    if (item.ProjectNode.OnlineState == QuaneVelEnumNodeOnlineState.Online || item.ProjectNode.OnlineState == QuaneVelEnumNodeOnlineState.TBD)
                    {
                        action.EnabledFlag = true;
                        break;
                    }
                }
                if (action.EnabledFlag)
                {
                    if (sep)
                    {
                        menu.Items.Add(new Separator());
                        sep = false;
                    }
                    menu.Items.Add(action.GetMenuItem());
                    entriesAdded++;
                }

                // Closes the connect/disconnect group. If it added anything, the next entry added
                // gets a separator in front of it.
                if (entriesAdded > 0)
                {
                    entriesAdded = 0;
                    sep = true;
                }

                action = new clsAction(((App)Application.Current).GetString(enumItemText.MultiSelectUploadDevices), false, CommandUploadSelectedDevices_Action);
                // Without the upload role the action stays disabled and is not added, whatever the
                // devices support.
                if (PWApp.UserRoleFlag(enumUserRoles.UPLOADDEVICE))
                {
                    foreach (var item in items)
                    {
                        if (item.ProjectNode.CatalogueObject.UseCaseSupported(QuaneVelEnumDeviceUseCase.Upload))
                        {
                            action.EnabledFlag = true;
                            break;
                        }
                    }
                }
                if (action.EnabledFlag)
                {
                    if (sep)
                    {
                        menu.Items.Add(new Separator());
                        sep = false;
                    }
                    menu.Items.Add(action.GetMenuItem());
                    entriesAdded++;
                }

                action = new clsAction(((App)Application.Current).GetString(enumItemText.MultiSelectDownloadDevices), false, CommandDownloadSelectedDevices_Action);
                // Same rule as upload, using the download role and the Download use case.
                if (PWApp.UserRoleFlag(enumUserRoles.DOWNLOADDEVICE))
                {
                    foreach (var item in items)
                    {
                        if (item.ProjectNode.CatalogueObject.UseCaseSupported(QuaneVelEnumDeviceUseCase.Download))
                        {
                            action.EnabledFlag = true;
                            break;
                        }
                    }
                }
                if (action.EnabledFlag)
                {
                    if (sep)
                    {
                        menu.Items.Add(new Separator());
                        sep = false;
                    }
                    menu.Items.Add(action.GetMenuItem());
                    entriesAdded++;
                }

                if (entriesAdded > 0)
                {
                    entriesAdded = 0;
                    sep = true;
                }

                action = new clsAction(((App)Application.Current).GetString(enumItemText.MultiSelectRemoveDevices), CommandRemoveSelectedDevices_Action);
                // Remove does not look at the items: it depends only on the delete role and on
                // diagnosis not being active.
                action.EnabledFlag = (PWApp.UserRoleFlag(enumUserRoles.DELETEDEVICE) && !diagActive);
                if (action.EnabledFlag)
                {
                    if (sep)
                    {
                        menu.Items.Add(new Separator());
                        sep = false;
                    }
                    menu.Items.Add(action.GetMenuItem());
                    entriesAdded++;
                }
            }
            // Only entries from the remove group count here, since entriesAdded was reset at each
            // earlier group boundary; the pending sep flag is not consulted.
            if (entriesAdded > 0)
            {
                entriesAdded = 0;
                menu.Items.Add(new Separator());
            }
            // Select-all appears while any item is unchecked, and unselect-all while any item is
            // checked. With 4 items and 2 checked, both appear; with none checked, only select-all
            // appears, and only if the list is not empty.
            if (items.Count < m_NodeList.Count)
            {
                action = new clsAction(((App)Application.Current).GetString(enumItemText.MultiSelectSelectAll), CommandCheckAll_Action);
                menu.Items.Add(action.GetMenuItem());
                entriesAdded++;
            }
            if (items.Count > 0)
            {
                action = new clsAction(((App)Application.Current).GetString(enumItemText.MultiSelectUnselectAll), CommandUncheckAll_Action);
                menu.Items.Add(action.GetMenuItem());
                entriesAdded++;
            }

            return menu;
        }

        /// <summary>
        /// Returns a new list holding the checked items in list order, empty when nothing is
        /// checked, so callers can use it outside the lock.
        /// </summary>
        private List<clsVMNodeItem> GetSelectedItems()
        {
            List<clsVMNodeItem> list = new List<clsVMNodeItem>();
            lock (m_NodeListLockObject)
            {
                foreach (var n in m_NodeList)
                {
                    if (n.IsChecked)
                    {
                        list.Add(n);
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// Recursive: returns true when nodeitem lies somewhere under parentitem. On the way back
        /// up it sets IsExpanded on each item of that path, but never on nodeitem itself.
        /// </summary>
        private bool ExpandParents(clsVMNodeItem parentitem, clsVMNodeItem nodeitem)
        {
            bool foundit = false;
            foreach (clsVMNodeItem item in parentitem.ChildList)
            {
                if (item == nodeitem)
                {
                    foundit = true;
                    break;
                }
                else
                {
                    if (ExpandParents(item, nodeitem))
                    {
                        foundit = true;
                        break;
                    }
                }
            }
            if (foundit)
            {
                parentitem.IsExpanded = true;
            }
            return foundit;
        }

        /// <summary>
        /// Walks the flat list in order. The first entry whose subtree contains nodeitem has its
        /// path expanded and the walk ends; reaching nodeitem first ends it with nothing expanded.
        /// </summary>
        public void ExpandParents(clsVMNodeItem nodeitem)
        {
            lock (m_NodeListLockObject)
            {
                foreach (clsVMNodeItem item in m_NodeList)
                {
                    if (item == nodeitem)
                    {
                        // Hier darf der Knoten selber nicht mehr expandiert werden !
                        return;
                    }
                    else
                    {
                        if (ExpandParents(item, nodeitem))
                        {
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Climbs two levels, taking the first parent each time, and returns null when either level
        /// has no parent. It is the same two-step climb NodeAdd uses.
        /// </summary>
        private IQuaneVelProjectNode GetParent(IQuaneVelProjectNode node)
        {
            IQuaneVelProjectNode retnode = null;
            if (node.Parents.Count > 0)
            {
                IQuaneVelProjectNode pnode = node.Parents[0];
                if (pnode.Parents.Count > 0)
                {
                    retnode = pnode.Parents[0];
                }
            }
            return retnode;
        }
        
        /// <summary>
        /// Recursive builder for a rebuild, called with a null parent for the root nodes. It first
        /// adds an item for parentnode, then sorts nodelist by the current project-view sort. It
        /// recurses into each node, passing the children of that node's children as the next list.
        /// </summary>
        private void NodeAdd(IQuaneVelProjectNode2 parentnode, IList<IQuaneVelProjectNode> nodelist, ObservableCollection<clsVMNodeItem> projnodelist)
        {
            if (parentnode != null)
            {
                // A private DTM protocol-converter node gets no item of its own. Its nodelist
                // entries are still added below, and the single-node NodeAdd attaches them to the
                // converter's own parent instead.
                if (parentnode.CatalogueObject.PrivateNode && parentnode.IsDtmProtocolConverter)
                {
                    parentnode = parentnode.Parents[0].Parents[0] as IQuaneVelProjectNode2;

                    foreach (clsVMNodeItem n in projnodelist)
                    {
                        if (parentnode.Id == n.ProjectNode.Id)
                        {
                            break;
                        }
                    }
                }
                else
                {
                    NodeAdd(parentnode, projnodelist);
                }
            }

            if (nodelist != null)
            {
                if (nodelist.Count > 0)
                {
                    // The sort reads the program parameter on every build, which is why a sort
                    // change triggers a full rebuild.
                    var sortedList = QuaneVelHelperProjectViewSort.GetSortedList(PWApp.ProgramParameterProjectViewSort, nodelist);
                    foreach (var node in sortedList)
                    {
                        // The next level sits two hops down: each direct child is passed over, and
                        // its own children are collected.
                        List<IQuaneVelProjectNode> childlist = new List<IQuaneVelProjectNode>();
                        foreach (IQuaneVelProjectNode c in node.Children)
                        {
                            foreach (IQuaneVelProjectNode cc in c.Children)
                            {
                                childlist.Add(cc);
                            }
                        }

                        NodeAdd((IQuaneVelProjectNode2)node, childlist, projnodelist);
                    }
                }
            }
        }

        /// <summary>
        /// Creates one item for node and inserts it directly after its parent's item in
        /// projnodelist, one Level deeper. With no parent, or a parent not found in the list, it
        /// goes to index 0 at Level 0. Returns the parent item that was found, not the new item, or
        /// null.
        /// </summary>
        private clsVMNodeItem NodeAdd(IQuaneVelProjectNode2 node, ObservableCollection<clsVMNodeItem> projnodelist)
        {
            clsVMNodeItem retnode = null;

            lock (m_NodeListLockObject)
            {
                int index = 0;
                if (node.Parents.Count > 0)
                {
                    // The parent item is looked up by the id two parent hops up. If that node is a
                    // private protocol converter, two more hops are climbed, so its children
                    // attach to the converter's parent.
                    IQuaneVelProjectNode2 parentnode = node.Parents[0].Parents[0] as IQuaneVelProjectNode2;
                    if (parentnode.CatalogueObject.PrivateNode && parentnode.IsDtmProtocolConverter)
                    {
                        parentnode = parentnode.Parents[0].Parents[0] as IQuaneVelProjectNode2;
                    }

                    string psid = parentnode.Id;
                    foreach (clsVMNodeItem n in projnodelist)
                    {
                        if (n.Systemtag == psid)
                        {
                            retnode = n;
                            // Trace: a parent at index 2 gives index 3. Siblings are each inserted
                            // at that same index, so a sibling added later sits above one added
                            // earlier, while each earlier sibling keeps its own children below it.
                            index = projnodelist.IndexOf(n) + 1;
                            break;
                        }
                    }
                }
                clsVMNodeItem nn = new clsVMNodeItem(this, node, retnode == null ? 0 : retnode.Level + 1, retnode);
                // The item reports check changes to this view. NodeRemove and RefreshList detach
                // this same delegate before disposing the item.
                nn.CheckChanged += m_NodeItemCheckChangedCallback;
                projnodelist.Insert(index, nn);
            }

            return retnode;
        }

        /// <summary>
        /// Removes the item with the node's id from the flat list, then removes each of its
        /// ChildList items the same way, and finally detaches and disposes it. The recursive calls
        /// can take the lock again because C# lock is re-entrant. The break leaves the outer loop
        /// before it would enumerate the changed collection.
        /// </summary>
        private void NodeRemove(IQuaneVelProjectNode node, bool sendonpropertychanged = true)
        {
            try
            {
                lock (m_NodeListLockObject)
                {
                    string systag = node.Id;

                    foreach (clsVMNodeItem item in m_NodeList)
                    {
                        if (item.Systemtag == systag)
                        {
                            m_NodeList.Remove(item);

                            foreach (clsVMNodeItem kid in item.ChildList)
                            {
                                NodeRemove(kid.ProjectNode, false);
                            }

                            item.CheckChanged -= m_NodeItemCheckChangedCallback;
                            item.Dispose();
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw (ex);
            }
        }

        /// <summary>
        /// Full rebuild: builds a new item list from every root project node (one with no parents)
        /// and carries the selection over by Systemtag. It then queues the swap and the
        /// re-selection on the GUI thread in that order, so the item is in NodeList when
        /// SelectedItem is set. Setting it through the setter sends the selection to the core
        /// again.
        /// </summary>
        public void RefreshProject()
        {
            clsVMNodeItem activeitem = m_SelectedItem;

            m_CheckChangeBlocked = true;
            try
            {
                ObservableCollection<clsVMNodeItem> l = new ObservableCollection<clsVMNodeItem>();

                List<IQuaneVelProjectNode> list = new List<IQuaneVelProjectNode>();
                foreach (var n in PWApp.SOLRIREL.Project.Collection)
                {
                    if (n.Parents.Count == 0)
                    {
                        list.Add(n);
                    }
                }

                NodeAdd(null, list, l);

                // The old selected item belongs to the old list, so the new item with the same
                // Systemtag is looked up. If none is found, the selection becomes null.
                if (activeitem != null)
                {
                    string systag = activeitem.Systemtag;

                    // m_SelectedItem suchen...
                    activeitem = null;
                    foreach (var n in l)
                    {
                        if (n.Systemtag == systag)
                        {
                            activeitem = n;
                            break;
                        }
                    }
                }

                ((App)Application.Current).GuiThreadBeginInvoke(new Action<ObservableCollection<clsVMNodeItem>>(RefreshList), l);
                ((App)Application.Current).GuiThreadBeginInvoke(new Action<clsVMNodeItem>(item => SelectedItem = item), activeitem);
            }
            catch (Exception ex)
            {
                throw (ex);
            }
            finally
            {
                m_CheckChangeBlocked = false;
            }

            // Marks the status text stale after the rebuild; it is recomputed on the next read.
            UpdateSelectStateText();
        }

        /// <summary>
        /// Swaps the contents of the one bound collection. The old items are saved, the collection
        /// is cleared and refilled from list, and only then are the old items detached from the
        /// check callback and disposed. So no disposed item is in NodeList at any point.
        /// </summary>
        private void RefreshList(ObservableCollection<clsVMNodeItem> list)
        {
            List<clsVMNodeItem> l = new List<clsVMNodeItem>();
            lock (m_NodeList)
            {
                if (m_NodeList.Count > 0)
                {
                    l.AddRange(m_NodeList);
                    m_NodeList.Clear();
                }
                if (list.Count > 0)
                {
                    foreach (var n in list)
                    {
                        m_NodeList.Add(n);
                    }
                }

                foreach (var n in l)
                {
                    n.CheckChanged -= m_NodeItemCheckChangedCallback;
                    n.Dispose();
                }
            }
        }

        /// <summary>
        /// Only invalidates the text; the getter rebuilds it when the view reads SelectStateText
        /// after the notification.
        /// </summary>
        private void UpdateSelectStateText()
        {
            m_SelectStateText = null;
            OnPropertyChanged(nameof(SelectStateText));
        }

        #endregion

        #region Command functions

        /// <summary>
        /// Checks every item with the per-item handler muted, then refreshes the status text once.
        /// </summary>
        private void CommandCheckAll_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                m_CheckChangeBlocked = true;
                try
                {
                    lock (m_NodeList)
                    {
                        foreach (var item in m_NodeList)
                        {
                            item.IsChecked = true;
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    m_CheckChangeBlocked = false;
                }

                UpdateSelectStateText();

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Collects the project nodes of the checked items under the lock, then runs the use case
        /// outside it. The other selection commands below follow the same pattern.
        /// </summary>
        private void CommandConnectSelectedDevices_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                List<IQuaneVelProjectNode> list = new List<IQuaneVelProjectNode>();

                lock (m_NodeList)
                {
                    foreach (var item in m_NodeList)
                    {
                        if (item.IsChecked)
                        {
                            list.Add(item.ProjectNode);
                        }
                    }
                }

                modUseCase.ConnectDeviceList(PWApp.PWPO, list);

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// The checked set is not filtered by role or use case here; the menu entry was only
        /// enabled when at least one checked device qualified.
        /// </summary>
        private void CommandDownloadSelectedDevices_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                List<IQuaneVelProjectNode> list = new List<IQuaneVelProjectNode>();

                lock (m_NodeList)
                {
                    foreach (var item in m_NodeList)
                    {
                        if (item.IsChecked)
                        {
                            list.Add(item.ProjectNode);
                        }
                    }
                }

                modUseCase.DownloadDeviceList(list);

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Same pattern as download: every checked node is passed, whatever its own upload support.
        /// </summary>
        private void CommandUploadSelectedDevices_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                List<IQuaneVelProjectNode> list = new List<IQuaneVelProjectNode>();

                lock (m_NodeList)
                {
                    foreach (var item in m_NodeList)
                    {
                        if (item.IsChecked)
                        {
                            list.Add(item.ProjectNode);
                        }
                    }
                }

                modUseCase.UploadDeviceList(list);

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Every checked node is passed, including nodes that are not online.
        /// </summary>
        private void CommandDisconnectSelectedDevices_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                List<IQuaneVelProjectNode> list = new List<IQuaneVelProjectNode>();

                lock (m_NodeList)
                {
                    foreach (var item in m_NodeList)
                    {
                        if (item.IsChecked)
                        {
                            list.Add(item.ProjectNode);
                        }
                    }
                }

                modUseCase.DisconnectDeviceList(PWApp.PWPO, list);

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Passes every checked node, with no role or diagnosis check at this point; those were
        /// applied only when the menu was built.
        /// </summary>
        private void CommandRemoveSelectedDevices_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                List<IQuaneVelProjectNode> list = new List<IQuaneVelProjectNode>();

                lock (m_NodeList)
                {
                    foreach (var item in m_NodeList)
                    {
                        if (item.IsChecked)
                        {
                            list.Add(item.ProjectNode);
                        }
                    }
                }

                modUseCase.DeleteDeviceList(list);

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Ignored while select mode is on, and for any parameter that is not a node item. If the
        /// node failed to load, its exception message is shown instead. Otherwise the core runs the
        /// node's action with the context-menu user interface type.
        /// </summary>
        private void CommandShowDefaultUI_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                if (!IsSelectModeActive)
                {
                    if (parameter is clsVMNodeItem)
                    {
                        clsVMNodeItem i = parameter as clsVMNodeItem;
                        var n = i.ProjectNode as IQuaneVelProjectNode2;
                        if (n != null && n.LoadException != null)
                        {
                            ((App)Application.Current).MessageBox("No default userinterface available.\n\nError: " + n.LoadException.Message);
                        }
                        else
                        {
                            PWApp.PWPO.Action.DoProjectNodeAction(clsGuid.GetGuid(), i.ProjectNode, QuaneVelEnumUserinterfaceType.ContextMenu, "");
                        }
                    }
                }

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        private void CommandShowDevicePopup_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                // Ignored in select mode, like the default UI command.
                if (!IsSelectModeActive)
                {
                    if (parameter is clsVMNodeItem)
                    {
                        clsVMNodeItem i = parameter as clsVMNodeItem;
                        i.ShowDevicePopupMenu();
                    }
                }

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        private void CommandUncheckAll_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                m_CheckChangeBlocked = true;
                try
                {
                    lock (m_NodeList)
                    {
                        foreach (var item in m_NodeList)
                        {
                            item.IsChecked = false;
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    m_CheckChangeBlocked = false;
                }

                UpdateSelectStateText();

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        #endregion

        #region QuaneVel Events

        /// <summary>
        /// Marks the text stale for each single check change, except while a bulk operation has the
        /// flag set.
        /// </summary>
        private void NodeItem_CheckChanged(object sender, EventArgs e)
        {
            if (!m_CheckChangeBlocked)
            {
                UpdateSelectStateText();
            }
        }

        /// <summary>
        /// Shared by the before-new and before-open project events.
        /// </summary>
        private void SOLRIRELAction_BeforeProjectEvent(object sender, JALREFEN.EventArgs.QuaneVelEventBeforeActionProjectArgs e)
        {
            m_ProjectActionActive = true;
        }

        /// <summary>
        /// Shared by the new and open project events. It re-enables single node events and
        /// rebuilds, moving to the GUI thread when raised from another thread.
        /// </summary>
        private void SOLRIRELAction_ProjectEvent(object sender, JALREFEN.EventArgs.QuaneVelEventActionProjectArgs e)
        {
            m_ProjectActionActive = false;
            if (PWApp.PWPO.GUIThreadInvoker.InvokeRequired)
            {
                PWApp.PWPO.GUIThreadInvoker.BeginInvoke(new Action(RefreshProject));
            }
            else
            {
                RefreshProject();
            }
        }

        /// <summary>
        /// Re-posts itself to the GUI thread when needed. It then maps the core's node to the item
        /// with the same id, or to null when the node is null or not in the list.
        /// </summary>
        private void SOLRIREL_SetSelectedProjectNodeEvent(object sender, QuaneVelEventActionProjectNodeArgs e)
        {
            if (PWApp.PWPO.GUIThreadInvoker.InvokeRequired)
            {
                PWApp.PWPO.GUIThreadInvoker.BeginInvoke(new Action<object, QuaneVelEventActionProjectNodeArgs>(SOLRIREL_SetSelectedProjectNodeEvent), sender, e);
                return;
            }

            var pn = e.ProjectNode;
            clsVMNodeItem newitem = null;
            if (pn != null)
            {
                lock (m_NodeList)
                {
                    string systag = pn.Id;
                    foreach (clsVMNodeItem item in m_NodeList)
                    {
                        if (item.Systemtag == systag)
                        {
                            newitem = item;
                            break;
                        }
                    }
                }
            }

            if (m_SelectedItem != newitem)
            {
                m_SelectedItem = newitem;
                OnPropertyChanged("SelectedItem");
            }
        }

        /// <summary>
        /// Only device nodes arriving outside a new or open project action are added, and only that
        /// node: its item is inserted below its parent's item without walking the node's children.
        /// </summary>
        private void Project_AddProjectNodeEvent(object sender, JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs e)
        {
            if (!m_ProjectActionActive)
            {
                if (e.ProjectNode != null)
                {
                    if (e.ProjectNode.NodeTyp == QuaneVelEnumProjectNodeTyp.Device)
                    {
                        // Events immer im MainThread auslösen
                        if (PWApp.PWPO.GUIThreadInvoker.InvokeRequired)
                        {
                            PWApp.PWPO.GUIThreadInvoker.BeginInvoke(new Action<object, QuaneVelEventActionProjectNodeArgs>(Project_AddProjectNodeEvent), sender, e);
                        }
                        else
                        {
                            NodeAdd((IQuaneVelProjectNode2)e.ProjectNode, m_NodeList);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Mirrors the add handler. After a removal that leaves one item or none, select mode is
        /// turned off.
        /// </summary>
        private void Project_RemoveProjectNodeEvent(object sender, JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs e)
        {
            if (!m_ProjectActionActive)
            {
                if (e.ProjectNode != null)
                {
                    if (e.ProjectNode.NodeTyp == QuaneVelEnumProjectNodeTyp.Device)
                    {
                        if (PWApp.PWPO.GUIThreadInvoker.InvokeRequired)
                        {
                            PWApp.PWPO.GUIThreadInvoker.BeginInvoke(new Action<object, QuaneVelEventActionProjectNodeArgs>(Project_RemoveProjectNodeEvent), sender, e);
                        }
                        else
                        {
                            IQuaneVelProjectNode node = e.ProjectNode;
                            if (node != null)
                            {
                                NodeRemove(node);

                                if (m_NodeList.Count <= 1)
                                {
                                    IsSelectModeActive = false;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The sort order is applied only while building, so a sort change rebuilds the whole list.
        /// </summary>
        private void PWApp_ProjectViewSortChanged(object sender, EventArgs e)
        {
            RefreshProject();
        }

        #endregion
    }
}
