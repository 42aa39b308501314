// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Common
{
    /// <summary>Direction in which a title bar lays out its text.</summary>
    public enum LayoutDirection
    {
        Horizontal
    }
}
