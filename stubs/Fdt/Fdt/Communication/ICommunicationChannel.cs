// Stand-in for the FDT 2 common components: a communication channel of a communication DTM.

namespace Fdt.Communication
{
    public interface ICommunicationChannel
    {
        ICommunication Communication { get; }
        ISubscription Subscription { get; }
        IScanning Scanning { get; }
        ISubTopology SubTopology { get; }
        FdtList<BusCategory> SupportedProtocols { get; }
    }
}
