// Stand-in for the FDT common components: a function that the DTM executes on command.
namespace Fdt.Dtm.Functions
{
    public class CommandFunction
    {
    }
}
