// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Windows.Forms;
using Crownwood.DotNetMagic.Internal;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>A leaf of a <see cref="TabbedGroups"/> control: one tab control with its pages.</summary>
    public class TabGroupLeaf : ITabGroupNode
    {
        private readonly TabControl m_TabControl;
        private readonly int m_Unique;

        /// <summary>Leaf that followed this one when it was taken out of the tree.</summary>
        internal TabGroupLeaf Successor;

        internal TabGroupLeaf(int unique)
        {
            m_Unique = unique;
            m_TabControl = new TabControl();
            m_TabControl.ShowClose = true;
        }

        /// <summary>The control that shows the leaf: its tab control.</summary>
        public Control GroupControl
        {
            get { return m_TabControl; }
        }

        public TabControl TabControl
        {
            get { return m_TabControl; }
        }

        public TabPageCollection TabPages
        {
            get { return m_TabControl.TabPages; }
        }

        /// <summary>Number that tells this leaf from every other leaf of the group.</summary>
        public int Unique
        {
            get { return m_Unique; }
        }

        Control ITabGroupNode.NodeControl
        {
            get { return m_TabControl; }
        }

        internal TabGroupSequence ParentSequence { get; set; }

        TabGroupSequence ITabGroupNode.ParentSequence
        {
            get { return ParentSequence; }
            set { ParentSequence = value; }
        }
    }
}
