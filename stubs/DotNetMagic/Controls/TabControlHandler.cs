// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>A tab control of a group leaf was created or removed.</summary>
    public delegate void TabControlHandler(TabbedGroups tg, TabControl tc);
}
