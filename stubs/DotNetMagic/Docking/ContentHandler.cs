// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>Something happened to a content (hidden, auto-hide window opening).</summary>
    public delegate void ContentHandler(Content c, System.EventArgs cea);
}
