// Stand-in for the FDT common components: an entry of a DTM's report list.
namespace Fdt.Dtm.Reporting
{
    public class ReportItem
    {
    }
}
