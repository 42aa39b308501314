// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>The context menu of a docking window is about to show; Cancel suppresses it.</summary>
    public delegate void ContextMenuHandler(ContentCollection cc, System.Windows.Forms.ContextMenuStrip cms, System.ComponentModel.CancelEventArgs cea);
}
