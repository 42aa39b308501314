// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>A page asks to close.</summary>
    public delegate void PageCloseRequestHandler(TabbedGroups tg, TGCloseRequestEventArgs e);
}
