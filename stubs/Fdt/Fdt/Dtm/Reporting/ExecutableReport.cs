// Stand-in for the FDT common components: a report the DTM can generate.
namespace Fdt.Dtm.Reporting
{
    public class ExecutableReport
    {
    }
}
