/*
 * Holds a name, a value and an ordered list of child items, plus a changed flag. SetChanged moves
 * that flag and reports it through ChangedEvent only when it actually flips. Setting Value or
 * adding an item sets the flag; Reset and SetChanged(false) clear it. Clone copies the whole tree
 * of items.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using JALREFEN.EventArgs;
using JALREFEN.Interfaces;

namespace SOLRIREL.Database
{
    /// <summary>
    /// A named value with named child items, kept in the project file.
    /// </summary>
    public class clsPersistentDataItem : IQuaneVelPersistentDataItem
    {
        /// <summary>
        /// Fixed at construction; GetItem matches on it with ordinal string equality.
        /// </summary>
        private readonly string m_Name;
        private object m_Value;
        private readonly List<clsPersistentDataItem> m_Items = new List<clsPersistentDataItem>();
        private bool m_Changed = false;

        internal clsPersistentDataItem(string name, object value)
        {
            m_Name = name;
            m_Value = value;
        }

        public event EventHandler<QuaneVelEventBaseArgs> ChangedEvent;

        public string Name { get { return m_Name; } }

        public object Value
        {
            get { return m_Value; }
            // Any assignment sets the changed flag, even one of the same value.
            set
            {
                m_Value = value;
                SetChanged(true);
            }
        }

        public bool Changed { get { return m_Changed; } }

        public ReadOnlyCollection<IQuaneVelPersistentDataItem> Items
        {
            // A new read-only list on each call, not a live view.
            get { return m_Items.Cast<IQuaneVelPersistentDataItem>().ToList().AsReadOnly(); }
        }

        /// <summary>
        /// The live list; changes made through it do not set the changed flag.
        /// </summary>
        internal List<clsPersistentDataItem> ItemList { get { return m_Items; } }

        public IQuaneVelPersistentDataItem AddItem(string name, object initialvalue)
        {
            // Names are not checked: adding an existing name gives a second item, and GetItem then
            // finds only the first one.
            clsPersistentDataItem item = new clsPersistentDataItem(name, initialvalue);
            m_Items.Add(item);
            SetChanged(true);
            return item;
        }

        public IQuaneVelPersistentDataItem GetItem(string name)
        {
            // Returns null when no child has this name.
            return m_Items.FirstOrDefault(i => i.Name == name);
        }

        public bool RemoveItem(string name)
        {
            throw new NotImplementedException();
        }

        public IQuaneVelPersistentDataItem Clone()
        {
            // The clone starts unchanged and without event handlers; each child is cloned
            // recursively with its own children.
            clsPersistentDataItem clone = new clsPersistentDataItem(m_Name, m_Value);
            foreach (clsPersistentDataItem item in m_Items)
            {
                clone.m_Items.Add((clsPersistentDataItem)item.Clone());
            }
            return clone;
        }

        /// <summary>
        /// Empties value and items, as for a project without data for this item.
        /// </summary>
        internal void Reset()
        {
            m_Value = null;
            m_Items.Clear();
            SetChanged(false);
        }

        internal void SetChanged(bool changed)
        {
            // Raises no event when the flag already has this value.
            if (m_Changed == changed) return;
            m_Changed = changed;
            ChangedEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }
    }
}
