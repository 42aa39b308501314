// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>The layout is saved; the handler may write its own data.</summary>
    public delegate void SaveCustomConfigHandler(System.Xml.XmlTextWriter xmlOut);
}
