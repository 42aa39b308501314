// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>The contents known to a docking manager, shown or hidden.</summary>
    public class ContentCollection : IEnumerable
    {
        private readonly DockingManager m_Manager;
        private readonly List<Content> m_List = new List<Content>();

        internal ContentCollection(DockingManager manager)
        {
            m_Manager = manager;
        }

        /// <summary>Makes a new, hidden content for the control.</summary>
        public Content Add(Control control)
        {
            Content content = new Content(m_Manager, control);
            m_List.Add(content);
            return content;
        }

        public int Count
        {
            get { return m_List.Count; }
        }

        public Content this[int index]
        {
            get { return m_List[index]; }
        }

        internal void AddExisting(Content content)
        {
            m_List.Add(content);
        }

        /// <summary>Content with the given unique name, Nothing for none or an empty name.</summary>
        internal Content FindUnique(string uniqueName)
        {
            if (string.IsNullOrEmpty(uniqueName))
                return null;
            foreach (Content content in m_List)
            {
                if (content.UniqueName == uniqueName)
                    return content;
            }
            return null;
        }

        /// <summary>Enumerates a copy, so a loop may change the collection.</summary>
        public IEnumerator GetEnumerator()
        {
            return m_List.ToArray().GetEnumerator();
        }
    }
}
