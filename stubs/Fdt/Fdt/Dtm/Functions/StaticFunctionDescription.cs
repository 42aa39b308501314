// Stand-in for the FDT 3 common components: description of a static function of a device type.
namespace Fdt.Dtm.Functions
{
    public class StaticFunctionDescription
    {
    }
}
