// Stand-in for the FDT 2 common components: the kind of a communication error.
namespace Fdt.Communication
{
    public enum CommunicationErrors
    {
        Other,
        Aborted,
        ClientTimeout,
        CommInternalError,
        CommunicationBrokenAndIndeterminateState,
        CommunicationPacketProcessingFailed,
    }
}
