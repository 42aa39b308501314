// Stand-in for the FDT 3 common components: description of an argument of a function.
namespace Fdt.Dtm.Functions
{
    public class FunctionArgumentDescription
    {
    }
}
