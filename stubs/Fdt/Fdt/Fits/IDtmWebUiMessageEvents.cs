// Stand-in for the FDT 3 common components: events the frame forwards to a web user interface.
namespace Fdt.Fits
{
    public interface IDtmWebUiMessageEvents
    {
        void DtmSpecificEventOccured(DtmWebUiMessage[] messages);

        void TransactionStarted();

        void TransactionCommitted(FdtFitsDataSubSetInfo[] items);

        void TransactionClosed();
    }
}
