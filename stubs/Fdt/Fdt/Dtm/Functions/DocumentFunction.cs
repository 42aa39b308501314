// Stand-in for the FDT common components: a function that opens a document.
namespace Fdt.Dtm.Functions
{
    public class DocumentFunction
    {
    }
}
