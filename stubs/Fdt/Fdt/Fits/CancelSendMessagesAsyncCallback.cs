// Stand-in for the FDT 3 common components: answers the cancelling of a web user interface request.
namespace Fdt.Fits
{
    public delegate void CancelSendMessagesAsyncCallback(string asyncId, FdtFitsCancelResult result);
}
