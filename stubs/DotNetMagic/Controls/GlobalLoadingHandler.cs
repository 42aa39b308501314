// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>The layout is loaded; the reader stands on the data the GlobalSaving handler wrote.</summary>
    public delegate void GlobalLoadingHandler(TabbedGroups tg, System.Xml.XmlTextReader xmlIn);
}
