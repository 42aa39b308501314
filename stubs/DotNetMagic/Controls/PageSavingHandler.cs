// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>A page is written to a layout.</summary>
    public delegate void PageSavingHandler(TabbedGroups tg, TGPageSavingEventArgs e);
}
