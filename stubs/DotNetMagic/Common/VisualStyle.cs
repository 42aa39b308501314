// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Common
{
    /// <summary>Drawing style of the controls and docking windows.</summary>
    public enum VisualStyle
    {
        IDE
    }
}
