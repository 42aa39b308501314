// Stand-in for the FDT 2 common components: the parent communication channel a DTM talks through.
using Fdt.Communication;

namespace Fdt.Frame
{
    public interface ICommunicationChannelProxy
    {
        ICommunication Communication { get; }
        ISubscription Subscription { get; }
        IScanning Scanning { get; }
        FdtList<BusCategory> SupportedProtocols { get; }
    }
}
