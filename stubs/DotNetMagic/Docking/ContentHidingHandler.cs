// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>The user asks to hide a content; Cancel keeps it.</summary>
    public delegate void ContentHidingHandler(Content c, System.ComponentModel.CancelEventArgs cea);
}
