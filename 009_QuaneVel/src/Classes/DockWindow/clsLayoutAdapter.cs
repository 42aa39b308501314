using DevExpress.Xpf.Docking;
using DevExpress.Xpf.Docking.Base;
using System.Windows.Controls;

namespace QuaneVel.Classes.DockWindow
{
    /// <summary>
    /// DevExpress docking adapter that sends every restored window into the same group.
    /// </summary>
    public class clsLayoutAdapter : ILayoutAdapter
    {
        public clsLayoutAdapter()
        {

        }
        /// <summary>
        /// Resolves the parent of the passed open window item in the context of the specific
        /// DockLayoutManager.
        /// </summary>
        /// <param name="owner">DockLayoutManager , which defines the parent layout.</param>
        /// <param name="item">Window , which parent should be resolved.</param>
        /// <returns>The identifier of the open window's parent layout.</returns>
        public string Resolve(DockLayoutManager owner, object item)
        {
            // The item and owner are ignored, so every window lands in the group with this name,
            // which must exist in the layout.
            return "TabbedGroup1";
        }
    }
}
