// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>Where a content is shown: in a floating window or docked at one edge of the container.</summary>
    public enum State
    {
        Floating = 0,
        DockTop = 1,
        DockBottom = 2,
        DockLeft = 3,
        DockRight = 4
    }
}
