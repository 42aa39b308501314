using Fdt.Communication;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// Delivers the subscription callback of a subscription on the invocation thread.
    /// </summary>
    internal interface ISubscriptionCallbackInteractor
    {
        void SignalAsyncSubscription(TransactionResponse transactionResponse);
    }
}
