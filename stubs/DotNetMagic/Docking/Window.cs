// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.ComponentModel;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>A window inside a <see cref="Zone"/>.</summary>
    [ToolboxItem(false)]
    public class Window : Panel
    {
        internal Window()
        {
        }

        /// <summary>Zone that holds the window; Nothing while it sits in an auto-hide strip.</summary>
        public Zone ParentZone { get; internal set; }
    }
}
