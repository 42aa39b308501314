// Stand-in for the FDT 2 common components: raised when a DTM sends event messages to its user interfaces.

namespace Fdt.Dtm
{
    public delegate void DtmUiEventOccuredEventHandler(FdtList<DtmEventMessage> eventMessages);
}
