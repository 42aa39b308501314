// Stand-in for the FDT common components: the purpose a frame application uses a DTM function for.
namespace Fdt.Dtm.Functions
{
    public enum ApplicationId
    {
        configure
    }
}
