// Stand-in for the FDT 2 common components: called with each answer a subscribed communication channel sends.
namespace Fdt.Communication
{
    public delegate void SubscriptionCallback(TransactionResponse response);
}
