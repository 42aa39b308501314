/*
 * Holds one plant node's data and its children list, while clsPlant manages its place in the tree
 * (ParentNode and the list it sits in). Its public Begin methods change the caption or icon
 * synchronously. They then stamp the change date and mark the whole plant changed through Touch.
 * The internal setters change fields quietly, with no date, flag or event.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using SOLRIREL.General;

namespace SOLRIREL.Plant
{
    /// <summary>
    /// A node of the plant view.
    /// </summary>
    public class clsPlantNode : IQuaneVelPlantNode
    {
        /// <summary>
        /// The owning plant, used for Changed, for Previous's top-level sibling list, and by Touch.
        /// </summary>
        private readonly clsPlant m_Plant;
        private readonly string m_Id;
        private readonly List<clsPlantNode> m_Children = new List<clsPlantNode>();
        private string m_Caption;
        private Icon m_Icon = null;
        private IQuaneVelProjectNode m_ProjectNode = null;
        private readonly DateTime m_CreationDate;
        /// <summary>
        /// Starts equal to the creation date and moves forward with each Touch.
        /// </summary>
        private DateTime m_ChangeDate;

        internal clsPlantNode(clsPlant plant, string id, string caption, DateTime creationdate)
        {
            m_Plant = plant;
            m_Id = id;
            m_Caption = caption;
            m_CreationDate = creationdate;
            m_ChangeDate = creationdate;
        }

        /// <summary>
        /// Set by clsPlant when the node is inserted; null for a top-level node.
        /// </summary>
        internal clsPlantNode ParentNode { get; set; }
        internal List<clsPlantNode> ChildList { get { return m_Children; } }
        /// <summary>
        /// SetIcon, SetProjectNode and SetChangeDate change their field without Touch, so no date
        /// stamp, no plant flag and no event.
        /// </summary>
        internal void SetIcon(Icon icon) { m_Icon = icon; }
        internal void SetProjectNode(IQuaneVelProjectNode projnode) { m_ProjectNode = projnode; }
        internal void SetChangeDate(DateTime changedate) { m_ChangeDate = changedate; }

        public string Id { get { return m_Id; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PLANTVIEWNODE; } }

        public string Caption { get { return m_Caption; } }

        /// <summary>
        /// Reports the whole plant's flag, so every node of a changed plant reads as changed.
        /// </summary>
        public bool Changed { get { return m_Plant.Changed; } }

        public DateTime ChangeDate { get { return m_ChangeDate; } }

        public ReadOnlyCollection<IQuaneVelPlantNode> Children
        {
            // A new read-only list on each call, not a live view.
            get { return m_Children.Cast<IQuaneVelPlantNode>().ToList().AsReadOnly(); }
        }

        public DateTime CreationDate { get { return m_CreationDate; } }

        public Icon Icon { get { return m_Icon; } }

        public IQuaneVelPlantNode Parent { get { return ParentNode; } }

        /// <summary>
        /// The sibling before this node, null for the first.
        /// </summary>
        public IQuaneVelPlantNode Previous
        {
            get
            {
                // The siblings are the plant's top nodes when there is no parent.
                List<clsPlantNode> list = ParentNode == null ? m_Plant.RootNodes : ParentNode.ChildList;
                int idx = list.IndexOf(this);
                // Example: in [A, B, C], B gives idx 1 and returns A; A gives 0 and returns null.
                // A node no longer in its list gives -1 and also returns null.
                return idx > 0 ? list[idx - 1] : null;
            }
        }

        public IQuaneVelProjectNode ProjectNode { get { return m_ProjectNode; } }

        public event EventHandler<QuaneVelEventBaseArgs> ChangedEvent;
        public event EventHandler<QuaneVelEventActionPersistentDataArgs> GetPersistentDataEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetCaptionEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetIconEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetPersistentDataEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetProjectNodeEvent;

        public IAsyncResult BeginSetCaption(string invokeid, string caption, AsyncCallback callback, object state)
        {
            // A null caption is stored as an empty string; the call always succeeds.
            m_Caption = caption ?? "";
            // Touch runs before SetCaptionEvent, so its handlers already see the new change date
            // and the plant marked changed.
            Touch();
            SetCaptionEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetCaption(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// null removes the icon.
        /// </summary>
        public IAsyncResult BeginSetIcon(string invokeid, Icon icon, AsyncCallback callback, object state)
        {
            // Stored as given, with no copy and no check.
            m_Icon = icon;
            Touch();
            SetIconEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetIcon(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        private void Touch()
        {
            // Each change through a Begin setter stamps the current time, then marks the plant
            // changed, then raises ChangedEvent, in that order.
            m_ChangeDate = DateTime.Now;
            m_Plant.SetChanged(true);
            ChangedEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }

        public IAsyncResult BeginSetProjectNode(string invokeid, IQuaneVelProjectNode node, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndSetProjectNode(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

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
    }
}
