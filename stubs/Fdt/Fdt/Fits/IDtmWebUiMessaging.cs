// Stand-in for the FDT 3 common components: the messaging the frame offers a web user interface.
namespace Fdt.Fits
{
    public interface IDtmWebUiMessaging
    {
        void Init(string tag, string sessionId, int functionId, string functionInvokeId);

        void SendMessagesAsync(FdtFitsRequest request, SendMessagesAsyncCallback callback);

        void CancelSendMessagesAsync(string asyncId, CancelSendMessagesAsyncCallback callback);

        void Terminate(string reason);
    }
}
