// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>How a title bar fills its background: Active runs from BackColor to GradientActiveColor.</summary>
    public enum GradientColoring
    {
        Active
    }
}
