// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtActiveX2.
namespace Ralronex.Fdt100
{
    public interface IFdtActiveX2
    {
        bool CloseChannelActiveXControlRequest(string itemId);
        bool OpenChannelActiveXControlRequest(string itemId, string activeXContext);
        bool OpenDialogActiveXControlRequest(string itemId, string activeXContext);
        bool OpenDialogChannelActiveXControlRequest(string itemId, string activeXContext);
    }
}
