// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Collections.Generic;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Internal;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>
    /// A sequence of a <see cref="TabbedGroups"/> control: leaves and further sequences laid out
    /// side by side (Horizontal) or one above the other, with resize bars between them.
    /// </summary>
    public class TabGroupSequence : ITabGroupNode
    {
        private readonly TabbedGroups m_Group;
        private readonly SpacedPanel m_Panel;
        private readonly List<ITabGroupNode> m_Children = new List<ITabGroupNode>();

        internal TabGroupSequence(TabbedGroups group, bool horizontal)
        {
            m_Group = group;
            m_Panel = new SpacedPanel();
            m_Panel.Horizontal = horizontal;
            m_Panel.ProminentItem = ProminentChildControl;
        }

        /// <summary>Adds a new, empty leaf at the end of the sequence.</summary>
        public TabGroupLeaf AddNewLeaf()
        {
            TabGroupLeaf leaf = m_Group.CreateLeaf();
            InsertChild(m_Children.Count, leaf, 0);
            return leaf;
        }

        /// <summary>True when the prominent leaf is a child of this sequence (with recurse: at any depth).</summary>
        public bool ContainsProminent(bool recurse)
        {
            TabGroupLeaf prominent = m_Group.ProminentLeaf;
            if (prominent == null)
                return false;
            foreach (ITabGroupNode child in m_Children)
            {
                if (ReferenceEquals(child, prominent))
                    return true;
                TabGroupSequence sequence = child as TabGroupSequence;
                if (recurse && sequence != null && sequence.ContainsProminent(true))
                    return true;
            }
            return false;
        }

        internal SpacedPanel Panel
        {
            get { return m_Panel; }
        }

        internal bool Horizontal
        {
            get { return m_Panel.Horizontal; }
            set { m_Panel.Horizontal = value; }
        }

        internal IList<ITabGroupNode> Children
        {
            get { return m_Children.AsReadOnly(); }
        }

        internal int IndexOf(ITabGroupNode child)
        {
            return m_Children.IndexOf(child);
        }

        internal double WeightOf(ITabGroupNode child)
        {
            return m_Panel.GetWeight(child.NodeControl);
        }

        internal void SetWeight(ITabGroupNode child, double weight)
        {
            m_Panel.SetWeight(child.NodeControl, weight);
        }

        internal void InsertChild(int index, ITabGroupNode child, double weight)
        {
            if (index < 0 || index > m_Children.Count)
                index = m_Children.Count;
            m_Children.Insert(index, child);
            child.ParentSequence = this;
            m_Panel.InsertItem(index, child.NodeControl, weight);
        }

        internal void RemoveChild(ITabGroupNode child)
        {
            if (m_Children.Remove(child))
            {
                m_Panel.RemoveItem(child.NodeControl);
                child.ParentSequence = null;
            }
        }

        internal void ReplaceChild(ITabGroupNode oldChild, ITabGroupNode newChild)
        {
            int index = m_Children.IndexOf(oldChild);
            if (index < 0)
                return;
            m_Children[index] = newChild;
            oldChild.ParentSequence = null;
            newChild.ParentSequence = this;
            m_Panel.ReplaceItem(oldChild.NodeControl, newChild.NodeControl);
        }

        /// <summary>Gives all children, at every depth, the same share.</summary>
        internal void Rebalance()
        {
            m_Panel.Rebalance();
            foreach (ITabGroupNode child in m_Children)
            {
                TabGroupSequence sequence = child as TabGroupSequence;
                if (sequence != null)
                    sequence.Rebalance();
            }
        }

        internal void CollectLeaves(List<TabGroupLeaf> leaves)
        {
            foreach (ITabGroupNode child in m_Children)
            {
                TabGroupLeaf leaf = child as TabGroupLeaf;
                if (leaf != null)
                    leaves.Add(leaf);
                else
                    ((TabGroupSequence)child).CollectLeaves(leaves);
            }
        }

        private Control ProminentChildControl()
        {
            TabGroupLeaf prominent = m_Group.ProminentLeaf;
            if (prominent == null)
                return null;
            foreach (ITabGroupNode child in m_Children)
            {
                TabGroupSequence sequence = child as TabGroupSequence;
                if (ReferenceEquals(child, prominent) || (sequence != null && sequence.ContainsProminent(true)))
                    return child.NodeControl;
            }
            return null;
        }

        Control ITabGroupNode.NodeControl
        {
            get { return m_Panel; }
        }

        internal TabGroupSequence ParentSequence { get; set; }

        TabGroupSequence ITabGroupNode.ParentSequence
        {
            get { return ParentSequence; }
            set { ParentSequence = value; }
        }
    }
}
