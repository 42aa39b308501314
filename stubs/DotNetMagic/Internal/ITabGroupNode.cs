// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Windows.Forms;
using Crownwood.DotNetMagic.Controls;

namespace Crownwood.DotNetMagic.Internal
{
    /// <summary>A leaf or a sequence inside the tree of a TabbedGroups control.</summary>
    internal interface ITabGroupNode
    {
        /// <summary>Control that shows the node inside its parent sequence.</summary>
        Control NodeControl { get; }

        TabGroupSequence ParentSequence { get; set; }
    }
}
