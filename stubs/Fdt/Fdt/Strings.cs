// Stand-in for the FDT 2 common components: texts of the FDT library. The texts are not to be had; each answers
// with its own name.
namespace Fdt
{
    public static class Strings
    {
        public static string CurrentInvariant
        {
            get { return "CurrentInvariant"; }
        }
    }
}
