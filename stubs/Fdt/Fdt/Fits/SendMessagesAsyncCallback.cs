// Stand-in for the FDT 3 common components: answers a web user interface request.
namespace Fdt.Fits
{
    public delegate void SendMessagesAsyncCallback(FdtFitsResponse response);
}
