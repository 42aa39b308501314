/*
 * Keeps one clsPersistentDataItem per id in a dictionary. It creates the item on the first request
 * for that id and hands out the same instance on every later request. Add-ins reach items through
 * BeginAddPersistentObject, which completes at once. The internal Reset and Raise methods clear
 * the items and raise the save and update events. Reset empties items in place instead of dropping
 * them, so references already handed out stay valid.
 */
using System;
using System.Collections.Generic;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using SOLRIREL.General;

namespace SOLRIREL.Database
{
    /// <summary>
    /// The project's persistent objects: each descriptor (e.g. the frame's profiles) gets one data
    /// item, kept in the project file under its id. The item stays the same object for the whole
    /// session: a new or opened project sets its value (UpdatedEvent), a save first lets its owner
    /// write it (BeforeSaveEvent).
    /// </summary>
    public class clsDatabase : IQuaneVelDatabase
    {
        /// <summary>
        /// The fixed id this object reports through Id.
        /// </summary>
        internal const string CDATABASEID = "{B6F2C4A9-1E7D-4D35-9A08-5C3E71B2D64F}";

        /// <summary>
        /// Keyed by descriptor id; GetItem, Reset and RaiseAfterSave lock on the dictionary itself.
        /// </summary>
        private readonly Dictionary<string, clsPersistentDataItem> m_Objects = new Dictionary<string, clsPersistentDataItem>();

        public string Id { get { return CDATABASEID; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWDB; } }

        public event EventHandler<QuaneVelEventActionProjectArgs> AfterSaveEvent;
        public event EventHandler<QuaneVelEventBaseArgs> BeforeSaveEvent;
        public event EventHandler<QuaneVelEventActionProjectArgs> UpdatedEvent;

        public IAsyncResult BeginAddPersistentObject(IQuaneVelDescriptor descriptor, AsyncCallback callback, object state)
        {
            // The item is looked up or created now and the result is completed before returning. A
            // second call with the same descriptor id yields the same item.
            return clsAsyncAction.Completed<IQuaneVelPersistentDataItem>(GetItem(descriptor.Id), callback, state);
        }

        public IAsyncResult BeginAddPersistentObject(IQuaneVelDescriptor descriptor, IQuaneVelDescriptor parent, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public IQuaneVelPersistentDataItem EndAddPersistentObject(IAsyncResult asyncResult)
        {
            // Gives back the item that the matching Begin call passed to Completed.
            return clsAsyncAction.End<IQuaneVelPersistentDataItem>(asyncResult);
        }

        public IAsyncResult BeginRemovePersistentObject(IQuaneVelDescriptor descriptor, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndRemovePersistentObject(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        #region Intern

        internal IEnumerable<KeyValuePair<string, clsPersistentDataItem>> Objects { get { return m_Objects; } }

        /// <summary>
        /// Lookup and creation happen inside one lock, so two concurrent first requests for an id
        /// create only one item. A new item is named by the id and has no value.
        /// </summary>
        internal clsPersistentDataItem GetItem(string id)
        {
            lock (m_Objects)
            {
                clsPersistentDataItem item;
                if (!m_Objects.TryGetValue(id, out item))
                {
                    item = new clsPersistentDataItem(id, null);
                    m_Objects.Add(id, item);
                }
                return item;
            }
        }

        internal void Reset()
        {
            lock (m_Objects)
            {
                // Each item clears its value and children and drops its changed flag; the
                // dictionary keeps all its entries.
                foreach (clsPersistentDataItem item in m_Objects.Values) item.Reset();
            }
        }

        internal void RaiseBeforeSave()
        {
            BeforeSaveEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }

        internal void RaiseAfterSave(string invokeid, string name)
        {
            lock (m_Objects)
            {
                // The flags are cleared before AfterSaveEvent, so its handlers already see every
                // item as unchanged. Only the items that were changed raise their own ChangedEvent
                // here.
                foreach (clsPersistentDataItem item in m_Objects.Values) item.SetChanged(false);
            }
            AfterSaveEvent?.Invoke(this, new QuaneVelEventActionProjectArgs(invokeid, true, null, name));
        }

        internal void RaiseUpdated(string invokeid, string name)
        {
            // Passes invokeid and name through with success true; nothing on the items changes
            // here.
            UpdatedEvent?.Invoke(this, new QuaneVelEventActionProjectArgs(invokeid, true, null, name));
        }

        #endregion
    }
}
