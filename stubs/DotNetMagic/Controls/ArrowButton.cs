// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>Arrow drawn on the button of a <see cref="TitleBar"/>.</summary>
    public enum ArrowButton
    {
        Left,
        Right
    }
}
