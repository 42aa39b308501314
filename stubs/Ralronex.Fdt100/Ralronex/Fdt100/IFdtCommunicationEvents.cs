// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtCommunicationEvents.
namespace Ralronex.Fdt100
{
    public interface IFdtCommunicationEvents
    {
        void OnAbort(string communicationReference);
        void OnConnectResponse(string invokeId, string response);
        void OnDisconnectResponse(string invokeId, string response);
        void OnTransactionResponse(string invokeId, string response);
    }
}
