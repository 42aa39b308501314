// Stand-in for the FDT 3 common components: a web user interface function running in a host.
namespace Fdt.Fits
{
    public interface IDtmWebUiFunction
    {
        void InitAsync(DtmWebUiFunctionInitArguments arguments, IDtmWebUiFunctionCallback callback, IDtmWebUiMessaging messaging, IWebTrace trace);

        void CloseAsync(string invokeId, string asyncId);
    }
}
