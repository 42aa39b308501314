// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Common
{
    /// <summary>Raised by the library's collections when an item is inserted or removed at an index.</summary>
    public delegate void CollectionChange(int index, object value);
}
