// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Common
{
    /// <summary>Raised by the library's collections when they are cleared.</summary>
    public delegate void CollectionClear();
}
