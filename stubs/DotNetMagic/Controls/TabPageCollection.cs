// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Collections;
using System.Collections.Generic;
using Crownwood.DotNetMagic.Common;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>The pages of a <see cref="TabControl"/>, in tab order.</summary>
    public class TabPageCollection : IEnumerable
    {
        private readonly List<TabPage> m_List = new List<TabPage>();
        private readonly TabControl m_Owner;

        public event CollectionChange Inserted;
        public event CollectionChange Removing;
        public event CollectionChange Removed;
        public event CollectionClear Cleared;

        internal TabPageCollection(TabControl owner)
        {
            m_Owner = owner;
        }

        public int Count
        {
            get { return m_List.Count; }
        }

        public TabPage this[int index]
        {
            get { return m_List[index]; }
        }

        public TabPage Add(TabPage value)
        {
            Insert(m_List.Count, value);
            return value;
        }

        public void AddRange(TabPage[] values)
        {
            foreach (TabPage page in values)
                Add(page);
        }

        /// <summary>Inserts the page at index; a page of another tab control leaves that one first.</summary>
        public void Insert(int index, TabPage value)
        {
            if (value == null)
                return;
            if (value.Owner != null)
                value.Owner.TabPages.Remove(value);
            if (index < 0 || index > m_List.Count)
                index = m_List.Count;
            m_List.Insert(index, value);
            m_Owner.OnPageInserted(index, value);
            if (Inserted != null)
                Inserted(index, value);
        }

        public void Remove(TabPage value)
        {
            int index = m_List.IndexOf(value);
            if (index < 0)
                return;
            if (Removing != null)
                Removing(index, value);
            index = m_List.IndexOf(value);
            if (index < 0)
                return;
            m_List.RemoveAt(index);
            m_Owner.OnPageRemoved(index, value);
            if (Removed != null)
                Removed(index, value);
            m_Owner.OnPagesChanged();
        }

        internal void Clear()
        {
            for (int index = m_List.Count - 1; index >= 0; index--)
            {
                TabPage page = m_List[index];
                m_List.RemoveAt(index);
                m_Owner.OnPageRemoved(index, page);
            }
            if (Cleared != null)
                Cleared();
            m_Owner.OnPagesChanged();
        }

        internal int IndexOf(TabPage value)
        {
            return m_List.IndexOf(value);
        }

        internal bool Contains(TabPage value)
        {
            return m_List.Contains(value);
        }

        /// <summary>Enumerates a copy, so a loop may remove pages.</summary>
        public IEnumerator GetEnumerator()
        {
            return m_List.ToArray().GetEnumerator();
        }
    }
}
