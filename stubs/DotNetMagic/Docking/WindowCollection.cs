// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Collections;
using System.Collections.Generic;

namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>The windows of a zone, in order.</summary>
    public class WindowCollection : IEnumerable
    {
        private readonly List<Window> m_List = new List<Window>();

        internal WindowCollection()
        {
        }

        public int Count
        {
            get { return m_List.Count; }
        }

        public Window this[int index]
        {
            get { return m_List[index]; }
        }

        internal void Insert(int index, Window window)
        {
            if (index < 0 || index > m_List.Count)
                index = m_List.Count;
            m_List.Insert(index, window);
        }

        internal void Remove(Window window)
        {
            m_List.Remove(window);
        }

        public IEnumerator GetEnumerator()
        {
            return m_List.ToArray().GetEnumerator();
        }
    }
}
