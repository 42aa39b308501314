// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>Another page became the active page.</summary>
    public delegate void PageChangeHandler(TabbedGroups tg, TabPage tp);
}
