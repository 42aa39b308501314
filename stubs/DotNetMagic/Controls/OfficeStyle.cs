// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>Office look of a tab control.</summary>
    public enum OfficeStyle
    {
        Office2003
    }
}
