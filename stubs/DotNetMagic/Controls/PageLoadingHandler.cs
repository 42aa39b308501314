// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>A page is restored from a saved layout.</summary>
    public delegate void PageLoadingHandler(TabbedGroups tg, TGPageLoadingEventArgs e);
}
