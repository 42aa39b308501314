// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>The layout is loaded; the reader stands on the first element the SaveCustomConfig handler wrote.</summary>
    public delegate void LoadCustomConfigHandler(System.Xml.XmlTextReader xmlIn);
}
