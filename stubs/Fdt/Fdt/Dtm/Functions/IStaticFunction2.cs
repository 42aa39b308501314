// Stand-in for the FDT 2 common components: the second version of a DTM's static function.

namespace Fdt.Dtm.Functions
{
    public interface IStaticFunction2
    {
    }
}
