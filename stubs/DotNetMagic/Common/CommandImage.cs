// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
namespace Crownwood.DotNetMagic.Common
{
    /// <summary>Image of a menu or toolbar command; the frame only creates one to see that the library loads.</summary>
    public class CommandImage
    {
        public CommandImage()
        {
        }
    }
}
